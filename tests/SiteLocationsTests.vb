Imports NUnit.Framework

''' <summary>
''' The page's jobs, run through the site at 127.0.0.1:8080 as a browser runs them, against the
''' database that start.sh made. The signed-in user is the one in src/web.config.
''' </summary>
<TestFixture>
Public Class SiteLocationsTests

    ''' <summary>
    ''' Runs before each test, so every test starts with no sites, jobs, hosts or saved grid
    ''' settings, and the grid shows only the rows that test inserts.
    ''' </summary>
    <SetUp>
    Public Sub EmptyTheSites()
        SitePage.Query("TRUNCATE SiteLocations, ADDomains, DiscoveryJobs, Hosts, PasswordLists, PrivilegedAccounts, RemoteSessionCredentials, Reports, ResetTasksQueue, GridSettings")
    End Sub

    ''' <summary>
    ''' Runs after each test and gives the signed-in admin the role back, because the no-role test
    ''' deletes every SecurityAdminRoles row; ON CONFLICT DO NOTHING skips the insert where it would
    ''' clash with a row that is still there.
    ''' </summary>
    <TearDown>
    Public Sub GrantTheRoleAgain()
        SitePage.Query("INSERT INTO SecurityAdminRoles (UserName, RoleName) VALUES ('admin', 'RS Site Locations') ON CONFLICT DO NOTHING")
    End Sub

    Private Shared Function Flag(field As String, siteID As Integer) As Boolean
        Return SitePage.Query("SELECT " & field & " FROM SiteLocations WHERE SiteID = @p0", siteID)
    End Function

    <Test>
    Public Sub ListShowsEverySiteWithItsFields()
        ' Sets every status column directly, because AddSite fills in only the name; the angle
        ' brackets in the name check that the page HTML-encodes it and that Sites() decodes it
        ' back.
        SitePage.Query("INSERT INTO SiteLocations (SiteLocation, RefreshTables, AgentHeartbeatIssue, AgentHealthTooltip, AgentHeartbeatTime, AgentBuildNo, InstalledOn, DiscoveryDuration, HostHeartbeatDuration, HostHeartbeatInProgress) " &
                       "VALUES ('Branch <B>', TRUE, TRUE, 'Agent missed its poll', '2026-12-01 14:05:06', '9100', '2026-11-30', '00:01:05', '00:09:09', TRUE)")
        SitePage.AddSite("Annex")
        Dim page As SitePage = New SitePage().Open()

        ' Annex was added after Branch but is expected first, so the grid is expected to sort by
        ' name rather than by insertion order.
        CollectionAssert.AreEqual({"Annex", "Branch <B>"}, page.Sites())
        Dim row As String = page.Row("Branch <B>")
        ' The regex cuts out just the InProgressImage tag, so progress.gif must be on that element
        ' and not just anywhere in the row.
        StringAssert.Contains("progress.gif", Regex.Match(row, "InProgressImage[^>]*>").Value)
        StringAssert.Contains("title=""Agent missed its poll"" src=""../../images/status-error.png""", row)
        ' The stored 2026-12-01 14:05:06 must show with the day first, as 01/12/2026.
        StringAssert.Contains(">01/12/2026 14:05:06<", row)
        StringAssert.Contains("9100", row)
        StringAssert.Contains(">2026-11-30<", row)
        StringAssert.Contains(">00:01:05</span>", row)
        ' Because HostHeartbeatInProgress is TRUE, the stored host heartbeat duration must be
        ' hidden and its progress image shown instead.
        StringAssert.DoesNotContain("00:09:09", row)
        StringAssert.Contains("progress.gif", Regex.Match(row, "HostHeartbeatDurationInProgressImage[^>]*>").Value)
        ' Annex keeps the default status columns, so it is expected to show the okay icon.
        StringAssert.Contains("status-okay.png", page.Row("Annex"))
        StringAssert.DoesNotContain(">SiteID<", page.Html)
    End Sub

    <Test>
    Public Sub UserWithoutTheRoleIsSentToTheErrorPage()
        ' Deleting all role rows takes the role away from the signed-in user.
        SitePage.Query("DELETE FROM SecurityAdminRoles")
        ' Send does not follow redirects, so Location holds the redirect target itself.
        Assert.AreEqual("/error/nonsecurityadmin.aspx", New SitePage().Open().Location)
    End Sub

    <Test>
    Public Sub EditRedirectsToTheClickedSite()
        SitePage.AddSite("Annex")
        Dim branch As Integer = SitePage.AddSite("Branch")
        ' Click posts back the __doPostBack target of the link whose text is the site name.
        Dim page As SitePage = New SitePage().Open().Click("Branch")
        Assert.AreEqual("/admin/sitelocations/edit.aspx?SiteID=" & branch, page.Location)
    End Sub

    ' No licence is held, so the click stays on the page.
    <Test>
    Public Sub AddStaysOnThePageWithoutALicence()
        Dim page As SitePage = New SitePage().Open().Click("Add Remote Site")
        ' A null Location means the response had no Location header, so there was no redirect.
        Assert.IsNull(page.Location)
        StringAssert.Contains("Remote Site Locations", page.Html)
    End Sub

    <Test>
    Public Sub ClearProgressIndicatorsClearsOnlyThatSite()
        ' Both sites start with all three progress flags set, so any change can only come from the
        ' click.
        SitePage.Query("INSERT INTO SiteLocations (SiteLocation, RefreshTables, DiscoveryInProgress, PasswordResetInProgress) VALUES ('Annex', TRUE, TRUE, TRUE), ('Branch', TRUE, TRUE, TRUE)")
        ' ClickMenu searches only Branch's row, so Annex's menu item with the same text is never
        ' clicked.
        Dim page As SitePage = New SitePage().Open().ClickMenu("Branch", "Clear All Progress Indicators")
        ' AND binds tighter than OR, so the count is 2 only when Annex still has all three flags
        ' and Branch has none.
        Assert.AreEqual(2, SitePage.Query("SELECT COUNT(*) FROM SiteLocations WHERE RefreshTables AND DiscoveryInProgress AND PasswordResetInProgress AND SiteLocation = 'Annex' OR " &
                                          "NOT (RefreshTables OR DiscoveryInProgress OR PasswordResetInProgress) AND SiteLocation = 'Branch'"))
        StringAssert.DoesNotContain("progress.gif", page.Row("Branch"))
    End Sub

    <Test>
    Public Sub RefreshRemoteTablesFlagsOnlyThatSite()
        Dim annex As Integer = SitePage.AddSite("Annex")
        Dim branch As Integer = SitePage.AddSite("Branch")
        Dim page As SitePage = New SitePage().Open().ClickMenu("Branch", "Refresh Remote Tables")
        Assert.IsTrue(Flag("RefreshTables", branch))
        Assert.IsFalse(Flag("RefreshTables", annex))
        StringAssert.Contains("progress.gif", page.Row("Branch"))
    End Sub

    <Test>
    Public Sub DeleteKeepsASiteInUseAndAlerts()
        Dim branch As Integer = SitePage.AddSite("Branch")
        ' A queued reset task that points at the site is what makes it count as in use.
        SitePage.Query("INSERT INTO ResetTasksQueue (SiteID) VALUES (@p0)", branch)
        Dim page As SitePage = New SitePage().Open().ClickMenu("Branch", "Delete")
        CollectionAssert.AreEqual({"Branch"}, page.Sites())
        StringAssert.Contains("alert('This Site Location cannot be deleted", page.Html)
    End Sub

    <Test>
    Public Sub DeleteRemovesAnUnusedSite()
        Dim annex As Integer = SitePage.AddSite("Annex")
        SitePage.AddSite("Branch")
        ' The host points at Annex, so Branch can be deleted while Annex stays.
        SitePage.Query("INSERT INTO Hosts (SiteID) VALUES (@p0)", annex)
        Dim page As SitePage = New SitePage().Open().ClickMenu("Branch", "Delete")
        CollectionAssert.AreEqual({"Annex"}, page.Sites())
        StringAssert.Contains("displayPopupMessage('Site Location Successfully Deleted');", page.Html)
    End Sub

    <Test>
    Public Sub AgentInstallerItemOpensTheInstallerWindow()
        SitePage.AddSite("Branch")
        Dim page As SitePage = New SitePage().Open().ClickMenu("Branch", "View Agent Installer Instructions")
        ' The call must be written into a CDATA script block, with any whitespace allowed before
        ' it.
        Assert.That(page.Html, Does.Match("CDATA\[\s*OpenAgentInstallerWindow\(\);"))
    End Sub

    <Test>
    Public Sub RefreshGridShowsASiteAddedSinceThePageWasDrawn()
        ' The page is drawn before the site exists, so only the postback's fresh HTML can list it.
        Dim page As SitePage = New SitePage().Open()
        SitePage.AddSite("Branch")
        CollectionAssert.AreEqual({"Branch"}, page.Click("Refresh Grid").Sites())
    End Sub

    <Test>
    Public Sub RefreshAllRemoteTablesFlagsEverySite()
        SitePage.AddSite("Annex")
        SitePage.AddSite("Branch")
        Dim page As SitePage = New SitePage().Open().Click("Refresh All Remote Tables")
        Assert.AreEqual(2, SitePage.Query("SELECT COUNT(*) FROM SiteLocations WHERE RefreshTables"))
        StringAssert.Contains("progress.gif", page.Row("Annex"))
        StringAssert.Contains("progress.gif", page.Row("Branch"))
    End Sub

    <Test>
    Public Sub ToggleShowsThenHidesTheSiteIDColumn()
        Dim branch As Integer = SitePage.AddSite("Branch")
        Dim page As SitePage = New SitePage().Open().Click("Toggle Visibility of IDs")
        StringAssert.Contains(">SiteID<", page.Html)
        ' The ID cell starts with a line break and twelve spaces, and the expected markup matches
        ' them exactly.
        StringAssert.Contains(">" & vbCrLf & "            " & branch & "</td>", page.Row("Branch"))
        StringAssert.DoesNotContain(">SiteID<", page.Click("Toggle Visibility of IDs").Html)
    End Sub

    <Test>
    Public Sub PageSizeChoiceIsAppliedSavedAndLoadedByTheNextSession()
        ' Two-digit numbers keep the name order the same as the number order.
        For index As Integer = 1 To 25
            SitePage.AddSite("Site " & index.ToString("00"))
        Next
        Dim page As SitePage = New SitePage().Open().Choose("Reset to 20 Records")
        Assert.AreEqual(20, page.Sites().Count)
        StringAssert.Contains("displayPopupMessage('Grid Settings Successfully Saved.');", page.Html)
        ' After the choice, the box goes back to its italic placeholder option.
        StringAssert.Contains("selected=""selected"" style=""font-style: italic;"">Grid Layout Actions...", page.Html)

        ' A new SitePage has an empty cookie container and so starts a new session, which means
        ' the 20 must come from the saved GridSettings row.
        page = New SitePage().Open()
        Assert.AreEqual(20, page.Sites().Count)
        Assert.AreEqual(25, page.Choose("Reset to All Records").Sites().Count)
        ' A third session sees all 25, so choosing All Records was saved too.
        Assert.AreEqual(25, New SitePage().Open().Sites().Count)
    End Sub

    <Test>
    Public Sub SaveGridLayoutSavesTheCurrentPageSize()
        ' Call lets the chained expression stand as a statement; the grid has no sites here
        ' because of the SetUp truncate.
        Call New SitePage().Open().Choose("Reset to 30 Records").Choose("Reset to All Records").Choose("Save Grid Layout")
        Assert.AreEqual("30", SitePage.Query("SELECT SettingValue FROM GridSettings WHERE UserName = 'admin' AND GridName = 'SiteLocations'"))
    End Sub

End Class
