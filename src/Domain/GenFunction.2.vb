Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class GenFunction
        Public Sub HospitalInformation(ByRef html As String, ByVal hoCode As String)
        End Sub
    End Class
End Namespace
