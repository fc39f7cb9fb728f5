Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class PatientBLL
        ''' <summary>
        ''' The patient's row, with the age parts (years, months, days; 0 without a date of birth)
        ''' and the age text PtAge ("34Y 2M") worked out from ptd_dob today.
        ''' </summary>
        Public Function GetPatientById(ByVal ptNo As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT p.*, coalesce(extract(year FROM g)::int, 0) AS ptn_yearage," &
                " coalesce(extract(month FROM g)::int, 0) AS ptn_monthage, coalesce(extract(day FROM g)::int, 0) AS ptn_dayage," &
                " extract(year FROM g)::int || 'Y ' || extract(month FROM g)::int || 'M' AS ptage" &
                " FROM patient p, age(current_date, p.ptd_dob) g WHERE p.pt_no = @p0", ptNo)
        End Function

        Public Function SavePatientRemarks(ByVal ptNo As String, ByVal remarks As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String) As Boolean
            Return New ClassDbFunctions().ExecuteNonQuery("UPDATE patient SET ptalertremarks = @p1 WHERE pt_no = @p0", ptNo, remarks) > 0
        End Function
    End Class
End Namespace
