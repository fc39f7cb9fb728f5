Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PreCatherizationBLL
        Public Function GetMasterDataForPatient(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
