Namespace Cylaza.Sysatro.CAS.Domain
    Public Class DischargeSummaryBLL
        ''' <summary>
        ''' The discharge summaries of the patient numbers (joined as P1','P2), of one doctor unless doCode
        ''' is empty, newest admission first; allKinds "N" keeps only the summaries of cross visits.
        ''' trd_date is the date of the summary's transfer or cross visit.
        ''' </summary>
        Public Function SearchDischargeSummary(ByVal ptNos As String, ByVal doCode As String, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As String, ByVal allKinds As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT s.pt_no AS PtNo, s.ip_no, s.ds_slno, s.tr_slno, s.cv_slno, coalesce(t.trd_date, c.cvd_date) AS trd_date," &
                " a.admission_date AS ipd_date, s.do_code, d.doc_name" &
                " FROM discharge_summary s JOIN admission a ON a.ip_no = s.ip_no JOIN doctor d ON d.do_code = s.do_code" &
                " LEFT JOIN ip_transfer t ON t.tr_slno = s.tr_slno LEFT JOIN cross_visit c ON c.cv_slno = s.cv_slno" &
                " WHERE s.pt_no = ANY(@p0) AND (@p1 = '' OR s.do_code = @p1) AND (@p2 OR s.cv_slno IS NOT NULL)" &
                " ORDER BY a.admission_date DESC, s.ds_slno", ClassDbFunctions.SplitPatientNumbers(ptNos), doCode, allKinds <> "N")
        End Function
    End Class
End Namespace
