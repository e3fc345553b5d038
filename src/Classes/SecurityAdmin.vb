Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>True when the session's user holds the security administrator role.</summary>
        Public Shared Function QueryIfSecurityAdminRole(role As String) As Boolean
            Return Query("SELECT UserID FROM SecurityAdministrators WHERE UserID = @p0 AND Role = @p1",
                         CStr(HttpContext.Current.Session("UserID")), role).Rows.Count > 0
        End Function

    End Class

End Namespace
