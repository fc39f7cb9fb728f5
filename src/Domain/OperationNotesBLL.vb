Namespace Cylaza.Sysatro.CAS.Domain
    Public Class OperationNotesBLL
        ''' <summary>The patient's operation notes, OP ones (ipNo "") or those of an admission.</summary>
        Public Function GetOperationDate(ByVal ptNo As String, ByVal a2 As String, ByVal opip As String, ByVal ipNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT otnote_code, onc_entryfrom, ot_date FROM operation_note" &
                " WHERE pt_no = @p0 AND opip = @p1 AND coalesce(ip_no, '') = @p2 ORDER BY ot_date", ptNo, opip, ipNo)
        End Function
    End Class
End Namespace
