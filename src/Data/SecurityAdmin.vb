Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>
        ''' True when the signed-in user holds the security-admin role.
        ''' </summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal Role As String) As Boolean

            Return Database.Query("SELECT 1 FROM SecurityAdminRoles WHERE UserID = @UserID AND Role = @Role",
                "@UserID", Common.UserID, "@Role", Role).Rows.Count > 0

        End Function

    End Class

End Namespace
