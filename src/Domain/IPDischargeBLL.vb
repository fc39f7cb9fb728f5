Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPDischargeBLL
        ''' <summary>
        ''' The discharge summaries of the patient numbers (joined as P1','P2), newest admission first: the
        ''' discharging and the admitting doctor, and Trd_date, the date of the transfer a summary belongs to.
        ''' </summary>
        Public Function GetDischargeDate(ByVal ptNos As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As String, ByVal a5 As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT s.ds_slno, s.ip_no, s.pt_no AS PatientID, s.do_code AS DischargeDoCode, a.do_code AS IPADMISSDoCode," &
                " a.admission_date AS AdmissionDate, d.doc_name AS DoctorName, t.trd_date" &
                " FROM discharge_summary s JOIN admission a ON a.ip_no = s.ip_no JOIN doctor d ON d.do_code = s.do_code" &
                " LEFT JOIN ip_transfer t ON t.tr_slno = s.tr_slno" &
                " WHERE s.pt_no = ANY(@p0) ORDER BY a.admission_date DESC, s.ds_slno", CObj(ClassDbFunctions.SplitPatientNumbers(ptNos)))
        End Function
    End Class
End Namespace
