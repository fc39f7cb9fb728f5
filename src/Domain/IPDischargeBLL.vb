Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPDischargeBLL
        Public Function GetDischargeDate(ByVal ptNos As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As String, ByVal a5 As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
