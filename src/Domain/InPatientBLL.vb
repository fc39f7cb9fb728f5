Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class InPatientBLL
        Private Const CheckListEntries As String = " FROM checklist_entry e JOIN checklist c ON c.ck_code = e.ck_code WHERE e.pt_no = @p0 AND e.ck_code = @p1"

        ''' <summary>The OP visits of the given patient numbers (joined P1','P2), newest first.</summary>
        Public Function GetPatientVisitListData(ByVal ptNos As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal mode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT v.vsd_date AS VisitDateTime, v.emergency AS EmergencyVisit, d.restricted_ts AS RestrictedDoc, v.do_code AS DoCode," &
                " d.doc_name AS DoctorName, v.vsc_slno AS VisitSlNo, v.mh_code AS MhCode" &
                " FROM op_visit v JOIN doctor d ON d.do_code = v.do_code WHERE v.pt_no = ANY(@p0) ORDER BY v.vsd_date DESC",
                CObj(ClassDbFunctions.SplitPatientNumbers(ptNos)))
        End Function

        ''' <summary>The consultation (Opn_key) of one visit of the patient with the doctor.</summary>
        Public Function GetOPConsultationData(ByVal ptNo As String, ByVal doCode As String, ByVal visitSlNo As String, ByVal canViewRestricted As Boolean) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT opn_key FROM op_visit WHERE pt_no = @p0 AND do_code = @p1 AND vsc_slno::text = @p2", ptNo, doCode, visitSlNo)
        End Function

        Public Function GetCheckList() As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT ck_code, cks_name FROM checklist ORDER BY cks_name")
        End Function

        ''' <summary>
        ''' The patient's saved entries of a checklist: mode "I" those of admission ipNo, otherwise
        ''' the OP ones.
        ''' </summary>
        Public Function GetCheckListDate(ByVal ptNo As String, ByVal ipNo As String, ByVal ckCode As String, ByVal mode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT e.icn_slno, e.ip_no, e.vsc_slno, e.icd_entdate, c.ckc_singleentry" & CheckListEntries &
                " AND CASE WHEN @p2 = 'I' THEN e.ip_no = @p3 ELSE e.ip_no IS NULL END ORDER BY e.icd_entdate",
                ptNo, ckCode, mode, ipNo)
        End Function

        ''' <summary>All saved entries of the patient for a checklist, with its name (CKL_NAME).</summary>
        Public Function GetCheckListDesc(ByVal ptNo As String, ByVal ckCode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT c.cks_name AS ckl_name, e.icn_slno, e.icd_entdate" & CheckListEntries & " ORDER BY e.icd_entdate", ptNo, ckCode)
        End Function
    End Class
End Namespace
