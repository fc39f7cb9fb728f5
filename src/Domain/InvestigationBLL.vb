Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InvestigationBLL
        ''' <summary>The patient's consents, newest first.</summary>
        Public Function LoadConsent(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As Integer) As DataTable
            ' Only ptNo filters the consents, newest surgery_date first; the other three arguments
            ' do not reach the query.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT do_code, vsc_slno, consentcode, selection_type, surgery_date FROM consent WHERE pt_no = @p0 ORDER BY surgery_date DESC", ptNo)
        End Function

        ''' <summary>The consultations at which investigations were ordered for the patient, newest first.</summary>
        Public Function GetInvestigationDetails(ByVal ptNo As String) As DataTable
            ' DISTINCT collapses the several investigations ordered at one consultation into a
            ' single row, since the joins otherwise repeat the visit's key, doctor and date once
            ' for each order.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT DISTINCT v.opn_key, v.do_code, v.vsd_date, d.doc_name FROM investigation_order i" &
                " JOIN op_visit v ON v.opn_key = i.opn_key JOIN doctor d ON d.do_code = v.do_code" &
                " WHERE i.pt_no = @p0 ORDER BY v.vsd_date DESC", ptNo)
        End Function
    End Class
End Namespace
