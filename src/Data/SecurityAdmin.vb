Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>
        ''' True when the signed-in user holds this security administrator role.
        ''' </summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal Role As String) As Boolean
            Return Common.QueryDatabase("SELECT COUNT(*) FROM SecurityAdminRoles WHERE UserName = @p0 AND RoleName = @p1", HttpContext.Current.Session("UserName"), Role).Rows(0)(0) > 0
        End Function

    End Class

End Namespace
