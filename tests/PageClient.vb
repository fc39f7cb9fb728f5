Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Uses the running site as a browser does: keeps the session cookie, follows redirects, and
''' posts the last page back with its hidden fields (__VIEWSTATE, __EVENTVALIDATION, ...).
''' </summary>
Public Class PageClient
    ''' <summary>
    ''' Every address this client builds starts from this root; SignIn strips it back off so that
    ''' the return address becomes a path relative to the site.
    ''' </summary>
    Public Const Site As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Resolved from the test assembly's folder, so it depends on where the tests are built. The
    ''' header and print tests read this file line by line to find the entry that carries their own
    ''' probe value.
    ''' </summary>
    Public Shared ReadOnly LogFile As String = Path.Combine(Path.GetDirectoryName(GetType(PageClient).Assembly.Location), "../../src/Logs/PatientRecord.log")

    ''' <summary>
    ''' One container is given to every request from this client, so the session cookie set at
    ''' sign-in goes along with later GETs, postbacks and JSON posts.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer()
    ''' <summary>
    ''' Starts empty, so a PostBack before any page is loaded scrapes no hidden fields instead of
    ''' failing on Nothing.
    ''' </summary>
    Public Property Html As String = ""
    ''' <summary>
    ''' Set from the final response address after any redirects. PostBack posts to it, so a page
    ''' must have been fetched first.
    ''' </summary>
    Public Property Url As Uri
    Public Property Status As HttpStatusCode
    ''' <summary>
    ''' Read by tests that send with follow False, where the 3xx response's Location header tells
    ''' where the page would redirect.
    ''' </summary>
    Public Property Location As String

    ''' <summary>The record page's address for a patient, with today as the visit date unless given.</summary>
    Public Shared Function RecordUrl(ByVal ptNo As String, Optional ByVal extra As String = "", Optional ByVal visitDate As String = Nothing) As String
        ' Only Nothing falls back to today; an empty string passes through and gives "VisitDate="
        ' with no value, which the immunization test relies on. For example, RecordUrl("PT2001")
        ' gives "...?pt_no=PT2001&VisitNo=1&DoCode=D1&VisitDate=" followed by today's date.
        Return Site & "PR/PatientRecord.aspx?pt_no=" & ptNo & "&VisitNo=1&DoCode=D1&VisitDate=" & If(visitDate, Date.Today.ToString("dd/MM/yyyy")) & extra
    End Function

    ''' <summary>Signs the user in through the stand-in, which returns to the url.</summary>
    Public Function SignIn(ByVal userCode As String, ByVal url As String) As String
        ' Replacing Site with "/" turns the absolute address into a site-relative ReturnUrl. It is
        ' URL-encoded so that its own query string travels as one parameter. Redirects are
        ' followed, so Html ends on the target page.
        Return [Get](Site & "Login.aspx?UserCode=" & userCode & "&ReturnUrl=" & HttpUtility.UrlEncode(url.Replace(Site, "/")))
    End Function

    Public Function [Get](ByVal target As String, Optional ByVal follow As Boolean = True) As String
        ' A GET has no body, so Send sets no content type and writes no request stream.
        Return Send("GET", target, Nothing, Nothing, follow)
    End Function

    ''' <summary>Posts the last page back as __doPostBack(eventTarget) does, with the given fields.</summary>
    Public Function PostBack(ByVal eventTarget As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing, Optional ByVal follow As Boolean = True) As String
        Dim form As New Dictionary(Of String, String)
        ' Collects each hidden input as it is rendered. The pattern only matches attributes in the
        ' order type, name, id, value. Values are HTML-decoded because the markup escapes them.
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = HttpUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The dropdown is not a hidden input, so its selected option is copied here to keep the
        ' current menu order across postbacks; \w captures a one-character value such as E.
        Dim selected As Match = Regex.Match(Html, "<select name=""drpMenuOrder""[\s\S]*?<option selected=""selected"" value=""(\w)""")
        If selected.Success Then form("drpMenuOrder") = selected.Groups(1).Value
        ' These are set after the scraped fields so they override them, and the caller's fields
        ' come last so they override everything.
        form("__EVENTTARGET") = eventTarget
        form("__EVENTARGUMENT") = ""
        If fields IsNot Nothing Then
            For Each pair In fields
                form(pair.Key) = pair.Value
            Next
        End If
        ' Keys and values are URL-encoded one by one, so view-state characters such as + and =
        ' reach the server intact.
        Dim body As String = String.Join("&", form.Select(Function(p) HttpUtility.UrlEncode(p.Key) & "=" & HttpUtility.UrlEncode(p.Value)))
        Return Send("POST", Url.ToString(), body, "application/x-www-form-urlencoded", follow)
    End Function

    ''' <summary>A JSON POST, as the page's script calls a page method.</summary>
    Public Function PostJson(ByVal target As String, ByVal json As String) As String
        ' JSON posts leave Html and Url unchanged (see Send), so the loaded page is still there
        ' for later postbacks.
        Return Send("POST", target, json, "application/json; charset=utf-8", True)
    End Function

    Private Function Send(ByVal method As String, ByVal target As String, ByVal body As String, ByVal contentType As String, ByVal follow As Boolean) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        request.Method = method
        request.CookieContainer = cookies
        ' With follow False, a 3xx response is returned as it is, so Status and Location describe
        ' the redirect instead of its target.
        request.AllowAutoRedirect = follow
        If body IsNot Nothing Then
            request.ContentType = contentType
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            Using s As Stream = request.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = response.StatusCode
            Location = response.Headers("Location")
            Dim text As String = New StreamReader(response.GetResponseStream()).ReadToEnd()
            ' For a GET, contentType is Nothing, but OrElse short-circuits, so StartsWith never
            ' runs on Nothing. Only GETs and form posts replace the page state.
            If method = "GET" OrElse contentType.StartsWith("application/x-www") Then
                Url = response.ResponseUri
                Html = text
            End If
            Return text
        End Using
    End Function
End Class
