Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' One doctor as DoctorBLL.Retrieve fills it; every property except DoCode and DocName holds ""
    ''' in place of a NULL.
    ''' </summary>
    Public Class DoctorDto
        Public Property Salutation As String
        Public Property DocName As String
        Public Property DocQualification As String
        Public Property DocPhone As String
        Public Property DoCode As String
        Public Property DepartmentName As String
        Public Property Speciality As String
    End Class
End Namespace
