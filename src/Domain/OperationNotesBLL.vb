Namespace Cylaza.Sysatro.CAS.Domain
    Public Class OperationNotesBLL
        Public Function GetOperationDate(ByVal ptNo As String, ByVal a2 As String, ByVal opip As String, ByVal ipNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
