Namespace Passwordstate

    Public Class Common

        ''' <summary>Sends a session without a signed-in user (new or timed out) to the sign-in, which returns to url.</summary>
        Public Shared Sub QuerySessionStatus(url As String)
            Dim context = HttpContext.Current
            If CStr(context.Session("UserID")) = "" Then
                context.Response.Redirect("/signin.aspx?ReturnUrl=" & HttpUtility.UrlEncode(url))
            End If
        End Sub

        ''' <summary>The theme's styles for the head of a page.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor { background-color: " & ConfigurationManager.AppSettings("BaseColor") & "; }</style>"
        End Function

    End Class

End Namespace
