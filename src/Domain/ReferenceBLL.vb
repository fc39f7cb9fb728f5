Namespace Cylaza.Sysatro.CAS.Domain
    Public Class ReferenceBLL
        ''' <summary>The referrals made for the patient in an admission, oldest first.</summary>
        Public Function GetPtDocReference(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT * FROM referral WHERE pt_no = @p0 AND ip_no = @p1 ORDER BY ref_date", ptNo, ipNo)
        End Function
    End Class
End Namespace
