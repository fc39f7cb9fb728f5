Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PreCatherizationBLL
        ''' <summary>The admission's pre-catheterisation investigation records (EntryDate), oldest first.</summary>
        Public Function GetMasterDataForPatient(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            ' Rows must match both the patient and the admission, so the patient's records from
            ' other admissions are left out. Rows sharing one entry_date come back in no fixed
            ' order.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT slno, entry_date AS EntryDate, procedure_name FROM pre_cath_invgst WHERE pt_no = @p0 AND ip_no = @p1 ORDER BY entry_date", ptNo, ipNo)
        End Function
    End Class
End Namespace
