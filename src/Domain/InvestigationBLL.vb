Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InvestigationBLL
        Public Function LoadConsent(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As Integer) As DataTable
            Return New DataTable
        End Function

        Public Function GetInvestigationDetails(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
