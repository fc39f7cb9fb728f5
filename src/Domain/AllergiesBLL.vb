Namespace Cylaza.Sysatro.CAS.Domain
    Public Class AllergiesBLL
        Public Function RetrieveAsDt(ByVal ptNo As String, ByVal maxRows As Integer, ByVal allergyType As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
