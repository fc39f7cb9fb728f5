Namespace ASP
    ''' <summary>
    ''' The site's application class, which the page's ApplicationInstance property names. Web.config
    ''' has no Global.asax, so Mono uses this class through the build.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
