Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPConsultBLL
        ''' <summary>The doctors' progress notes of an admission, oldest first, with their transfer and cross-consult flags.</summary>
        Public Function EMR_IPAdmitList(ByVal ipNo As String, ByVal a2 As String, ByVal a3 As String, ByVal a4 As Integer) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT opn_key, do_code, vsd_date, transferconsult, crossconsult FROM ip_consult WHERE ip_no = @p0 ORDER BY vsd_date", ipNo)
        End Function
    End Class
End Namespace
