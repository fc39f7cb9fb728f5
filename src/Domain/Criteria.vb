Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>Conditions for a Retrieve: each is a field (a column the query names), an operator and a value.</summary>
    Public Class Criteria
        Public ReadOnly Items As New List(Of String())

        Public Sub Add(ByVal field As String, ByVal op As String, ByVal value As String, ByVal a4 As String)
            Items.Add({field, op, value})
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class
End Namespace
