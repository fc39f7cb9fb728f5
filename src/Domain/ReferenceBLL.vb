Namespace Cylaza.Sysatro.CAS.Domain
    Public Class ReferenceBLL
        Public Function GetPtDocReference(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
