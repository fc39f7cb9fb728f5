Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' One OP consultation as GetOpConsultation fills it; MLC is an Object so it can hold the
    ''' column's value or DBNull.
    ''' </summary>
    Public Class OpConsultDto
        Public Property VisitDate As Date
        Public Property PatientNo As String
        Public Property OpnKey As String
        Public Property DoctorCode As String
        Public Property MLC As Object
        Public Property VisitSlNo As String
        Public Property MedicationHistory As String
    End Class
End Namespace
