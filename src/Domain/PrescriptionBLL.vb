Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PrescriptionBLL
        ''' <summary>The consultations (OPN_KEY, VSD_DATE) of the patient with an ER assessment.</summary>
        Public Function CheckERforPR(ByVal ptNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT DISTINCT v.opn_key, v.vsd_date FROM clinical_entry c JOIN op_visit v ON v.opn_key = c.opn_key" &
                " WHERE c.pt_no = @p0 AND c.entry_type = @p1 ORDER BY v.vsd_date DESC", ptNo, "ER Assessment")
        End Function
    End Class
End Namespace
