' Lists site locations in a Telerik grid on an admin page and runs per-row and grid-wide actions
' against them. The first load checks the session, applies styling and saved grid settings, and
' redirects users who lack the site-locations security admin role or whose subscription has
' expired. NeedDataSource fills the grid and formats the heartbeat column. ItemDataBound stamps
' each row's SiteID onto its menu items so RadMenu1_ItemClick knows which site to act on. Actions
' that change data or display call Rebind, which raises NeedDataSource again.
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports Telerik.Web.UI.Grid
Imports System.Globalization


Public Class admin_sitelocations_default
    Inherits System.Web.UI.Page

    Protected Sub RadGrid1_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles RadGrid1.ItemDataBound

        ' Each row's menu items carry that row's SiteID, which RadMenu1_ItemClick reads back.
        If TypeOf e.Item Is GridDataItem Then
            Dim menu As RadMenu = CType(e.Item.FindControl("RadMenu1"), RadMenu)
            ' Only the children of the first top-level menu item receive the SiteID; any other
            ' menu items keep their own values.
            For Each item As RadMenuItem In menu.Items(0).Items
                item.Value = DataBinder.Eval(e.Item.DataItem, "SiteID").ToString()
            Next
        End If

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Setup and access checks run only on the first request, and postbacks skip them.
        If Not Page.IsPostBack
            Passwordstate.Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)
            litHead.Text = Environment.NewLine + Passwordstate.Common.ReturnCSSStyling
            Passwordstate.GridSetting.LoadGridSettings("SiteLocations", Session("ScreenResolution"), RadGrid1)

            If Not Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("RS Site Locations") Then
                ' Passing True ends the response here, so the later checks and setup do not run
                ' for a redirected user.
                Response.Redirect("/error/nonsecurityadmin.aspx", true)
            End If

            If Session("ValidStatus") = "3" Then
                Response.Redirect("expiredsubscription.aspx", true)
            End If

            ' On a passive node, adding and grid actions are disabled. Clearing OnClientClick also
            ' stops the button's client script from running.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
            End If
        End If

    End Sub


    Protected Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click

        ' The page redirects only when the licence check passes; otherwise the click does nothing
        ' visible.
        If Passwordstate.License.CheckRemoteSitesLicenseCount() = True Then
            Response.Redirect("add.aspx")
        End If

    End Sub


    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditSite" Then
            Response.Redirect("edit.aspx?SiteID=" & e.CommandArgument)
        End If

    End Sub


    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim value As String
        value = GridActionsComboBox.SelectedValue

        ' The value is "0" to turn paging off, "Save" to keep the current page size, or a page
        ' size. For example, "50" turns paging on with 50 rows and saves "50". "Save" with a
        ' PageSize of 25 saves "25".
        Select Case value
            Case "0"
                RadGrid1.AllowPaging = False
            Case "Save"
                value = RadGrid1.PageSize
            Case Else
                RadGrid1.AllowPaging = True
                RadGrid1.PageSize = value
        End Select

        Passwordstate.GridSetting.SaveGridSettings("SiteLocations", Session("ScreenResolution"), RadGrid1, value)
        ' Returning to page 0 keeps the page index inside the new page count.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Resetting the combo to its prompt text allows the same option to be picked again as a
        ' fresh change.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim s As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", s, True)

    End Sub


    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)

        Dim itemvalue As String
        itemvalue = e.Item.Value
        Dim split As String()
        Dim delimStr As String = "¿"
        Dim delimiter As Char() = delimStr.ToCharArray()
        ' ItemDataBound stores the SiteID alone, so split(0) is the whole value. For example, "12"
        ' gives split(0) = "12".
        split = itemvalue.Split(delimiter)

        ' Actions are matched on the item's display text, so renaming a menu item in markup
        ' disconnects it from its case here.
        Select Case e.Item.Text
            Case "Clear All Progress Indicators"
                Passwordstate.SiteLocation.ClearProgressIndicators(split(0))
                RadGrid1.Rebind()

            Case "Refresh Remote Tables"
                Passwordstate.SiteLocation.RefreshRemoteTables(split(0))
                RadGrid1.Rebind()

            Case "Delete"

                ' Deletion is refused while the site is still referenced. The alert lists the
                ' tables that may hold those references.
                If Passwordstate.SiteLocation.SiteLocationInUse(split(0)) Then
                    RadAjaxManager1.Alert("This Site Location cannot be deleted, as it is currently being used in one or more tables. Please remove these records before attempting to delete this Site Location. The Tables are:\n\nADDomains\nDiscoveryJobs\nHosts\n\PasswordLists\nPrivilegedAccounts\nRemoteSessionCredentials\nReports\n\ResetTasksQueue")
                Else
                    Passwordstate.SiteLocation.DeleteSiteLocation(split(0))
                    RadGrid1.Rebind()
                    Dim s As String = "displayPopupMessage('Site Location Successfully Deleted');"
                    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", s, True)
                End If

            Case "View Agent Installer Instructions"
                ' The SiteID goes into session before the client script opens the installer
                ' window.
                Session("SiteID") = split(0)
                Dim s As String = "OpenAgentInstallerWindow();"
                ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", s, True)

        End Select

    End Sub


    Protected Sub RadGrid1_PreRender(sender As Object, e As System.EventArgs) Handles RadGrid1.PreRender

        ' Visibility is applied in every PreRender, so a toggle takes effect on the same request
        ' that changes the flag.
        If Session("PG-ShowWebAPIIDs") = True Then
            RadGrid1.MasterTableView.GetColumn("SiteID").Visible = True
        Else
            RadGrid1.MasterTableView.GetColumn("SiteID").Visible = False
        End If

    End Sub


    Protected Sub ToggleAPIIDsButton_Click(sender As Object, e As System.EventArgs) Handles ToggleAPIIDsButton.Click

        ' Flips the session flag, then rebinds so PreRender shows or hides the SiteID column.
        If Session("PG-ShowWebAPIIDs") = True Then
            Session("PG-ShowWebAPIIDs") = False
            RadGrid1.Rebind()
        Else
            Session("PG-ShowWebAPIIDs") = True
            RadGrid1.Rebind()
        End If

    End Sub


    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        RadGrid1.DataSource = Passwordstate.SiteLocation.QuerySiteLocations({""})

        Dim columnTime As GridBoundColumn = CType(RadGrid1.Columns.FindByUniqueName("AgentHeartbeatTime"), GridBoundColumn)
        ' The user's culture is used first, then the session's CultureInfo. For example, "en-US"
        ' yields "{0:M/d/yyyy h:mm:ss tt}".
        If Not Session("UserCultureInfo").ToString() = "" Then
            Dim cultureInfo As New CultureInfo(Session("UserCultureInfo").ToString(), False)
            Dim dateTimeInfo As DateTimeFormatInfo = cultureInfo.DateTimeFormat
            columnTime.DataFormatString = "{0:" + dateTimeInfo.ShortDatePattern + " " + dateTimeInfo.LongTimePattern + "}"
        Else
            Dim cultureInfo As New CultureInfo(Session("CultureInfo").ToString(), False)
            Dim dateTimeInfo As DateTimeFormatInfo = cultureInfo.DateTimeFormat
            columnTime.DataFormatString = "{0:" + dateTimeInfo.ShortDatePattern + " " + dateTimeInfo.LongTimePattern + "}"
        End If

    End Sub


    Private Sub RefreshGridButton_Click(sender As Object, e As EventArgs) Handles RefreshGridButton.Click

        RadGrid1.Rebind()

    End Sub


    Private Sub RefreshTablesButton_Click(sender As Object, e As EventArgs) Handles RefreshTablesButton.Click

        ' Refreshes the remote tables for all sites at once, then rebinds so the grid shows the
        ' result.
        Passwordstate.SiteLocation.RefreshAllRemoteTables()
        RadGrid1.Rebind()

    End Sub

End Class
