Imports System.Web

Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class GenFunction
        ''' <summary>Puts the hospital's name, address and phones into a slip's placeholders.</summary>
        Public Sub HospitalInformation(ByRef html As String, ByVal hoCode As String)
            Dim r As DataRow = New HospitalBLL().GetHospital(hoCode).Rows(0)
            html = html.Replace("[HospitalName]", r("ho_name")).Replace("[HospitalAddress1]", r("ho_address1") & "").Replace("[HospitalAddress2]", r("ho_address2") & "") _
                .Replace("[HospitalPhone]", r("ho_phone") & "").Replace("[HospitalFax]", r("ho_fax") & "")
        End Sub

        ''' <summary>The rows as an HTML table (class TableData), headed by the column names; "" without rows.</summary>
        Public Shared Function HtmlTable(ByVal dt As DataTable) As String
            If dt.Rows.Count = 0 Then Return ""
            Dim cells = Function(tag As String, values As IEnumerable(Of Object)) "<tr>" & String.Concat(values.Select(Function(v) "<" & tag & ">" & HttpUtility.HtmlEncode(v & "") & "</" & tag & ">")) & "</tr>"
            Return "<table class='TableData' style='width:100%;'>" & cells("th", dt.Columns.Cast(Of DataColumn).Select(Function(col) CObj(col.ColumnName))) &
                String.Concat(dt.Rows.Cast(Of DataRow).Select(Function(r) cells("td", r.ItemArray))) & "</table>"
        End Function
    End Class
End Namespace
