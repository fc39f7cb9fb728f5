Namespace Cylaza.Sysatro.CAS.Domain
    Public Class VitalsBLL
        Public Function GetNursesVisitDate(ByVal ptNo As String, ByVal visitNo As String, ByVal doCode As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
