Namespace Cylaza.Sysatro.CAS.Domain
    Public Class DischargeSummaryBLL
        Public Function SearchDischargeSummary(ByVal ptNos As String, ByVal doCode As String, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As String, ByVal a8 As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
