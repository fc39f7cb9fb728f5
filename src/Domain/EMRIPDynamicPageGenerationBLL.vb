Namespace Cylaza.Sysatro.CAS.Domain
    Public Class EMRIPDynamicPageGenerationBLL
        ''' <summary>
        ''' The patient's saved dynamic pages of a page group, OP ones (ipNo "") or those of an
        ''' admission (opip "IP"), oldest first.
        ''' </summary>
        Public Function GetEdnTypeofSavedData(ByVal ptNo As String, ByVal a2 As String, ByVal a3 As String, ByVal hoCode As String, ByVal ipNo As String, ByVal pageGroup As String, ByVal a7 As Object, ByVal a8 As String, ByVal opip As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT d.edn_type, p.edc_repkey, d.dfd_date, d.dfc_slno, d.usc_name, d.vsc_slno" &
                " FROM dynamic_page_data d JOIN dynamic_page p ON p.edn_type = d.edn_type" &
                " WHERE d.pt_no = @p0 AND d.hocode = @p1 AND coalesce(d.ip_no, '') = @p2 AND p.page_group = @p3 AND d.opip = @p4" &
                " ORDER BY d.dfd_date, d.dfc_slno", ptNo, hoCode, ipNo, pageGroup, opip)
        End Function

        ''' <summary>The nodes of a page type's tree.</summary>
        Public Function GenerateTreeForType(ByVal ednType As String, ByVal a2 As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT edc_desc, edc_controldata FROM dynamic_page_tree WHERE edn_type = @p0 ORDER BY edc_slno", ednType)
        End Function
    End Class
End Namespace
