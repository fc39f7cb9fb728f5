Namespace Cylaza.Sysatro.CAS.Domain
    Public Class ImmunizationBLL
        Public Function LoadImmunization(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As Boolean, ByVal a4 As Boolean, ByVal mode As String, ByVal a6 As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
