Namespace Cylaza.Sysatro.CAS.Domain
    Public Class SettingsBLL
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Return New HospitalSettingsDto
        End Function

        Public Function GetDoctorSettings(ByVal doCode As String) As DoctorSettingsDto
            Return New DoctorSettingsDto
        End Function

        Public Function GetDiabeticPassportSettings() As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
