Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Stand-in for the hospital's sign-in service (not rebuilt here): Login.aspx signs in the sample
''' user that ?UserCode names (default U1), from the users table, and returns to ReturnUrl.
''' </summary>
Public Class SignInStandIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim user As DataRow = New ClassDbFunctions().GetDataTable("SELECT * FROM users WHERE usercode = @p0", If(context.Request("UserCode"), "U1")).Rows(0)
        For Each key As String In {"UserCode", "UserName", "HoCode", "DoCode"}
            context.Session(key) = user(key).ToString()
        Next
        context.Response.Redirect(context.Request("ReturnUrl"))
    End Sub
End Class
