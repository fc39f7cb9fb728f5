Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class PatientBLL
        Public Function GetChronologicalMenuforPR(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
