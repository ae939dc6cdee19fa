'Stand-in for the back office's sign-in, which is not part of this code: SignIn.axd?User=...&ReturnUrl=...
'signs the named user in with Forms authentication, opens the promotion setup to the session and returns to ReturnUrl.
Public Class SignIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        FormsAuthentication.SetAuthCookie(context.Request.QueryString("User"), False)
        context.Session("Promotion_Setup") = True
        context.Session("LangID") = 1
        context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
    End Sub

End Class
