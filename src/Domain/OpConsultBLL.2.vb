Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class OpConsultBLL
        Public Function GetOpConsultation(ByVal opnKey As String) As OpConsultDto
            Return New OpConsultDto
        End Function

        Public Function EMR_LoadTreatment_Sum(ByVal ptNo As String, ByVal doCode As String, ByVal opnKey As String, ByVal a4 As String, ByVal visitSlNo As String, ByVal a6 As String, ByVal a7 As String, ByVal visitDate As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String, ByVal a15 As String, ByVal a16 As String) As String
            Return ""
        End Function
    End Class
End Namespace
