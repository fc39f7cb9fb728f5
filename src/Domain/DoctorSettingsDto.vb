Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Doctor settings with defaults: both Hide flags start as "N", the text settings as "" and
    ''' FixedConsultPanel as 0.
    ''' </summary>
    Public Class DoctorSettingsDto
        Public Property FixedConsultPanel As Integer
        Public Property HideTreatmentSummHospitalHead As String = "N"
        Public Property HideTreatmentSummDrHead As String = "N"
        Public Property DrConsultType As String = ""
        Public Property DefaultDocLabel As String = ""
    End Class
End Namespace
