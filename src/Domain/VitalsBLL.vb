Namespace Cylaza.Sysatro.CAS.Domain
    Public Class VitalsBLL
        ''' <summary>
        ''' The patient's nurses assessments (of one visit, or of all when visitNo is ""): VisitDate,
        ''' its day as text (vDate), the visit's Mhcode and the assessing Do_Code.
        ''' </summary>
        Public Function GetNursesVisitDate(ByVal ptNo As String, ByVal visitNo As String, ByVal doCode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT c.ent_date AS VisitDate, to_char(c.ent_date, 'DD/MM/YYYY') AS vDate, v.mh_code AS Mhcode, c.do_code" &
                " FROM clinical_entry c LEFT JOIN op_visit v ON v.opn_key = c.opn_key" &
                " WHERE c.pt_no = @p0 AND c.entry_type = @p1 AND (@p2 = '' OR c.vsc_slno::text = @p2) ORDER BY c.ent_date",
                ptNo, "Nurses Assessment", visitNo)
        End Function
    End Class
End Namespace
