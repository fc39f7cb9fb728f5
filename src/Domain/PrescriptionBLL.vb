Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PrescriptionBLL
        Public Function CheckERforPR(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
