Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPConsultBLL
        Public Function EMR_IPAdmitList(ByVal ipNo As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As Integer) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
