Namespace Cylaza.Sysatro.CAS.Domain
    Public Class HospitalBLL
        ''' <summary>
        ''' The hospital's row by its code; the table is empty when no hospital matches.
        ''' </summary>
        Public Function GetHospital(ByVal hoCode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT * FROM hospital WHERE hocode = @p0", hoCode)
        End Function
    End Class
End Namespace
