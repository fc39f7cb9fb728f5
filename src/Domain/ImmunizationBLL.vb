Namespace Cylaza.Sysatro.CAS.Domain
    Public Class ImmunizationBLL
        ''' <summary>The patient's immunizations.</summary>
        Public Function LoadImmunization(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As Boolean, ByVal a4 As Boolean, ByVal mode As String, ByVal a6 As String) As DataTable
            ' Only ptNo filters the rows, oldest given_date first; mode and the other arguments
            ' leave the query unchanged, and no match gives an empty table.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT vaccine, given_date, do_code FROM immunization WHERE pt_no = @p0 ORDER BY given_date", ptNo)
        End Function
    End Class
End Namespace
