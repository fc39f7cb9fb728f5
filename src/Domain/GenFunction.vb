Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.Hosting

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The site's common functions: the log file, date text and the signed-in session.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Appends one line, with the exception when there is one, to the log file that the
        ''' setting LogFile names (a path under the site when it begins with ~).
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal source As String)
            Dim logPath As String = ConfigurationManager.AppSettings("LogFile")
            If logPath.StartsWith("~") Then logPath = HostingEnvironment.MapPath(logPath)
            Directory.CreateDirectory(Path.GetDirectoryName(logPath))
            Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message
            If ex IsNot Nothing Then line = line & " | " & ex.ToString().Replace(Environment.NewLine, " ")
            SyncLock GetType(GenFunction)
                File.AppendAllText(logPath, line & Environment.NewLine)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Formats a date value, or a date text in the site's culture; gives "" for DBNull,
        ''' Nothing, an empty value and the default date.
        ''' </summary>
        Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
            If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString().Trim() = "" Then Return ""
            Dim d As Date = CDate(value)
            If d = Nothing Then Return ""
            Return d.ToString(format)
        End Function

        ''' <summary>
        ''' Sends a browser without a signed-in user to the sign-in page, which returns it here.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") & "" = "" Then
                context.Response.Redirect(ConfigurationManager.AppSettings("LoginUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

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
