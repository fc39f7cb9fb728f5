Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Holds only data: every member is an auto-property with no logic, and nothing here fills it.
    ''' </summary>
    Public Class PatientRecordDto
        Public Property Type As String
        Public Property Slno As String
        Public Property TotalCount As Integer
        Public Property CurrentCount As Integer
        Public Property Success As String
    End Class
End Namespace
