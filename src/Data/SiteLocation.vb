Namespace Passwordstate

    Public Class SiteLocation

        ''' <summary>
        ''' Every remote site, with the fields that the grid binds under the names it reads.
        ''' </summary>
        Public Shared Function QuerySiteLocations(ByVal Filters() As String) As DataTable
            Return Common.QueryDatabase("SELECT SiteID AS ""SiteID"", SiteLocation AS ""SiteLocation"", RefreshTables AS ""RefreshTables"", " &
                "AgentHeartbeatIssue AS ""AgentHeartbeatIssue"", AgentHealthTooltip AS ""AgentHealthTooltip"", AgentHeartbeatTime AS ""AgentHeartbeatTime"", " &
                "AgentBuildNo AS ""AgentBuildNo"", InstalledOn AS ""InstalledOn"", " &
                "DiscoveryDuration AS ""DiscoveryDuration"", DiscoveryInProgress AS ""DiscoveryInProgress"", " &
                "AccountHeartbeatDuration AS ""AccountHeartbeatDuration"", AccountHeartbeatInProgress AS ""AccountHeartbeatInProgress"", " &
                "HostHeartbeatDuration AS ""HostHeartbeatDuration"", HostHeartbeatInProgress AS ""HostHeartbeatInProgress"", " &
                "PasswordResetDuration AS ""PasswordResetDuration"", PasswordResetInProgress AS ""PasswordResetInProgress"" " &
                "FROM SiteLocations ORDER BY SiteLocation")
        End Function

        ''' <summary>
        ''' Clears the site's table refresh flag and its four in-progress flags.
        ''' </summary>
        Public Shared Sub ClearProgressIndicators(ByVal SiteID As Integer)
            Common.QueryDatabase("UPDATE SiteLocations SET RefreshTables = FALSE, DiscoveryInProgress = FALSE, AccountHeartbeatInProgress = FALSE, " &
                                 "HostHeartbeatInProgress = FALSE, PasswordResetInProgress = FALSE WHERE SiteID = @p0", SiteID)
        End Sub

        ''' <summary>
        ''' Flags the site's tables for its agent to refresh.
        ''' </summary>
        Public Shared Sub RefreshRemoteTables(ByVal SiteID As Integer)
            Common.QueryDatabase("UPDATE SiteLocations SET RefreshTables = TRUE WHERE SiteID = @p0", SiteID)
        End Sub

        Public Shared Sub RefreshAllRemoteTables()
            Common.QueryDatabase("UPDATE SiteLocations SET RefreshTables = TRUE")
        End Sub

        ''' <summary>
        ''' True while any of the tables that the page's alert names refers to the site.
        ''' </summary>
        Public Shared Function SiteLocationInUse(ByVal SiteID As Integer) As Boolean
            Dim tables As String() = {"ADDomains", "DiscoveryJobs", "Hosts", "PasswordLists", "PrivilegedAccounts", "RemoteSessionCredentials", "Reports", "ResetTasksQueue"}
            Dim sql As String = String.Join(" UNION ALL ", tables.Select(Function(table) "SELECT SiteID FROM " & table & " WHERE SiteID = @p0"))
            Return Common.QueryDatabase(sql, SiteID).Rows.Count > 0
        End Function

        Public Shared Sub DeleteSiteLocation(ByVal SiteID As Integer)
            Common.QueryDatabase("DELETE FROM SiteLocations WHERE SiteID = @p0", SiteID)
        End Sub

    End Class

End Namespace
