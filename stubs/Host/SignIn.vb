' Stand-in for the sign-in of the larger program: a user name alone signs in, with no password.
Namespace Stubs

    Public Class SignIn
        Implements IHttpHandler, IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        ''' <summary>Posting a user name puts it in Session("UserID") and returns to ReturnUrl; else the form is shown.</summary>
        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim userName = context.Request.Form("UserName")
            If userName <> "" Then
                context.Session("UserID") = userName
                context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
            End If
            context.Response.Write("<html><body><form method=""post"">User name <input name=""UserName"" /> <input type=""submit"" value=""Sign In"" /></form></body></html>")
        End Sub
    End Class

End Namespace
