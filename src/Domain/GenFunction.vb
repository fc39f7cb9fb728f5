Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.Hosting

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The site's common functions: the log file, date text and the signed-in session.
    ''' </summary>
    Partial Public Class GenFunction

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
    End Class
End Namespace
