Namespace Cylaza.Sysatro.CAS.Domain
    Public Class Criteria
        Public Sub Add(ByVal field As String, ByVal op As String, ByVal value As String, ByVal a4 As String)
        End Sub

        Public Sub Clear()
        End Sub
    End Class
End Namespace
