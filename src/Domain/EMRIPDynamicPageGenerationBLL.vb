Namespace Cylaza.Sysatro.CAS.Domain
    Public Class EMRIPDynamicPageGenerationBLL
        Public Function GetEdnTypeofSavedData(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As String, ByVal hoCode As String, ByVal ipNo As String, ByVal pageGroup As String, ByVal a7 As Object, ByVal a8 As String, ByVal opip As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String) As DataTable
            Return New DataTable
        End Function

        Public Function GenerateTreeForType(ByVal ednType As String, ByVal a2 As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
