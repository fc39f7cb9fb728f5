Namespace Cylaza.Sysatro.CAS.Domain
    Public Class DoctorBLL
        Public Function Retrieve(ByVal c As Criteria) As List(Of DoctorDto)
            Return New List(Of DoctorDto)
        End Function

        Public Function GetDeptDoctors(ByVal doCode As String, ByVal a2 As String, ByVal a3 As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetDoctorSignature(ByVal doCode As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
