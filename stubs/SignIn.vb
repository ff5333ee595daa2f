' Stand-in for the product's sign-in, which is not rebuilt: it takes a user name, checks no password and
' grants no role. It sets the session values the pages read, then returns to the path it was given.
Public Class SignIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.HttpMethod = "POST" Then
            context.Session("UserName") = context.Request.Form("UserName")
            context.Session("ScreenResolution") = context.Request.Form("ScreenResolution")
            context.Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("PassiveNode"))
            context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
        End If
        context.Response.Write("<!DOCTYPE html><html><body><form method=""post"">User name <input name=""UserName"" /> " &
            "<input type=""hidden"" name=""ScreenResolution"" /><input type=""submit"" value=""Sign in"" /></form>" &
            "<script>document.forms[0].ScreenResolution.value = screen.width + 'x' + screen.height;</script></body></html>")
    End Sub
End Class
