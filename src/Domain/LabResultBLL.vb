Namespace Cylaza.Sysatro.CAS.Domain
    Public Class LabResultBLL
        Public Function LoadLabResult(ByVal a1 As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As String, ByVal a5 As String, ByVal a6 As String, ByVal a7 As String, ByVal a8 As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String, ByVal a15 As String, ByVal a16 As String, ByVal a17 As String, ByVal a18 As String, ByVal a19 As String, ByVal a20 As String, ByVal a21 As Boolean, ByVal a22 As Boolean, ByVal a23 As String, ByVal a24 As String, ByVal a25 As String, ByVal a26 As String) As String
            Return ""
        End Function

        Public Function LoadRadiologyResult(ByVal a1 As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As String, ByVal a5 As String, ByVal a6 As String, ByVal a7 As String, ByVal a8 As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String) As String
            Return ""
        End Function
    End Class
End Namespace
