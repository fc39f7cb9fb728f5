Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class OpConsultBLL
        ''' <summary>The OP visits of the given patient numbers (joined P1','P2), newest first.</summary>
        Public Function GetOpVisits(ByVal ptNos As String, ByVal doCode As String, ByVal visitSlNo As Integer) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT v.pt_no AS PatientNo, v.vsc_slno AS VisitSlNo, v.do_code AS DoCode, v.vsd_date AS VisitDate, v.opn_key," &
                " d.doc_name AS Doctor, v.opc_disposal FROM op_visit v JOIN doctor d ON d.do_code = v.do_code" &
                " WHERE v.pt_no = ANY(@p0) ORDER BY v.vsd_date DESC", CObj(ClassDbFunctions.SplitPatientNumbers(ptNos)))
        End Function

        ''' <summary>The admission histories taken from the patient (opip "OP": at OP visits).</summary>
        Public Function GetAdmissionHistory(ByVal ptNo As String, ByVal doCode As String, ByVal opip As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT do_code, vsc_slno, ent_date AS ahd_vsddate FROM clinical_entry" &
                " WHERE pt_no = @p0 AND opip = @p1 AND entry_type = @p2 ORDER BY ent_date DESC", ptNo, opip, "Admission History")
        End Function
    End Class
End Namespace
