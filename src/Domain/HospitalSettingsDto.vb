Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Hospital settings whose three text properties start as "" rather than Nothing.
    ''' </summary>
    Public Class HospitalSettingsDto
        Public Property WebImagePath As String = ""
        Public Property EmergencyPhoneNumber As String = ""
        Public Property HospitalSlogan As String = ""
    End Class
End Namespace
