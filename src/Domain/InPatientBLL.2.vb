Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class InPatientBLL
        Public Function GetPatientRecordData(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetPatientAdmissonsListForPrint(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
