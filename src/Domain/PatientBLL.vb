Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PatientBLL
        Public Function GetPatientById(ByVal ptNo As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String) As DataTable
            Return New DataTable
        End Function

        Public Function SavePatientRemarks(ByVal ptNo As String, ByVal remarks As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String) As Boolean
            Return False
        End Function

        Public Function GetPatientRelations(ByVal ptNo As String, ByVal active As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetChronologicalMenuforPR(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
