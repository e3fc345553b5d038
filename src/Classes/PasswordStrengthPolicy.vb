Namespace Passwordstate

    Public Class PasswordStrengthPolicy

        ''' <summary>The policies ordered by name: all of them for "", else the one with that ID.</summary>
        Public Shared Function QueryPasswordStrengthPolicy(passwordStrengthPolicyID As String) As DataTable
            Return Query("SELECT * FROM PasswordStrengthPolicies WHERE @p0 = '' OR PasswordStrengthPolicyID = @p0 ORDER BY PolicyName",
                         passwordStrengthPolicyID)
        End Function

        ''' <summary>Sets the password lists of the policy back to the Default Policy (ID 1), then deletes the policy.</summary>
        Public Shared Sub DeletePasswordStrengthPolicy(passwordStrengthPolicyID As Integer)
            Query("UPDATE PasswordLists SET PasswordStrengthPolicyID = 1 WHERE PasswordStrengthPolicyID = @p0;
                   DELETE FROM PasswordStrengthPolicies WHERE PasswordStrengthPolicyID = @p0", passwordStrengthPolicyID)
        End Sub

    End Class

End Namespace
