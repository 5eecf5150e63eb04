' Builds the whole control tree of the remote site locations admin page in code. The tree holds a
' head with stylesheets, scripts and a confirm script for the row menu, and a form with a script
' manager, an AJAX manager and a main panel. That panel holds a paged, sortable grid of sites, a
' row of link buttons and a grid-layout combo box. FrameworkInitialize runs BuildControlTree once,
' and each Build function creates its control, stores it in the inherited member of the same name
' where one exists, sets its properties and adds children through IParserAccessor in the order
' they render. Grid cells are filled later, row by row, by DataBinding handlers that read the
' current data item through Eval or the GridItem's DataItem.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI

Namespace ASP

    ''' <summary>
    ''' The page type ASP.NET creates for ~/admin/sitelocations/default.aspx; because it is not
    ''' partial, every control field it assigns, such as RadGrid1 or litHead, is an inherited
    ''' member, and the IRequiresSessionState marker gives the request read-write session access.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class admin_sitelocations_default_aspx
        Inherits Global.admin_sitelocations_default
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' First half of the markup RenderStyleCodeBlock writes; it deliberately ends inside an
        ''' open href attribute, so whatever is written between this and StyleBlockEnd becomes that
        ''' link's href.
        ''' </summary>
        Private Const StyleBlockStart As String =
            vbCrLf &
            "  <script type='text/javascript' src=""../../js/grid_toolbar.js""></script>  " & vbCrLf &
            "        <link rel=""stylesheet"" type=""text/css"" href="""

        ''' <summary>
        ''' Closes the href attribute and the link tag, then adds inline CSS that tightens grid
        ''' header and row padding, hides the grouping panel and raises popup z-indexes; the second
        ''' rule for ".rgRow td, .rgAltRow td" comes later with the same selector, so its
        ''' cursor:pointer wins over the first.
        ''' </summary>
        Private Const StyleBlockEnd As String =
            """ />" & vbCrLf &
            "        <style type=""text/css"">" & vbCrLf &
            "            .rgHeader {padding-bottom: 4px !important; padding-top: 4px !important;}" & vbCrLf &
            "            .rgRow td, .rgAltRow td {padding-bottom: 0px; padding-top: 0px;} " & vbCrLf &
            "            .rgGroupCol {padding: 0px !important; width: 20px;}" & vbCrLf &
            "            .rgMasterTable div.rgGroupPanel div table td.rgGroupHeader {line-height: 13px !important;}" & vbCrLf &
            "            )" & vbCrLf &
            "            select {margin: 0px !important; margin-left: 5px !important;}" & vbCrLf &
            "            .ajax__calendar_container {z-index:2;}" & vbCrLf &
            "            .rgRow td, .rgAltRow td {padding-bottom: 0px; padding-top: 0px; cursor:pointer;} " & vbCrLf &
            "            .radCalendarPopup {z-index: 1010;}" & vbCrLf &
            "            .rgPageNext, .rgPagePrev, .rgPageLast, .rgPageFirst  {margin-top: 3px;}" & vbCrLf &
            "            .rgGroupPanel {height: 18px; display: none;}" & vbCrLf &
            "        </style>" & vbCrLf &
            vbCrLf &
            "    "

        ''' <summary>
        ''' The app-relative path lets "~" URLs in this tree resolve against the page's own folder;
        ''' the script timeout is raised so long-running server work from this page is not cut off
        ''' by that limit.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/sitelocations/default.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of page events such as Page_Load, so every
        ''' handler in this tree has to be attached with AddHandler, as the builders below do.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Gives the literal this page as its template control so that, when it is created inside a
        ''' grid row template, it resolves relative to this page and not the row.
        ''' </summary>
        Private Function NewTemplateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' HtmlLink resolves a "~" Href against the application root when it renders; rel and type
        ''' are set as plain attributes because HtmlLink has no typed properties for them.
        ''' </summary>
        Private Function BuildStylesheetLink(href As String) As HtmlLink
            Dim link As New HtmlLink()
            link.Href = href
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' Empty literal placed in the head and stored in the inherited litHead member; any Text
        ''' given to it later is written inside the head between the title and the style block.
        ''' </summary>
        Private Function BuildLitHead() As WebControls.Literal
            Dim literal As New WebControls.Literal()
            litHead = literal
            literal.ID = "litHead"
            Return literal
        End Function

        ''' <summary>
        ''' The code block has no children; its output comes entirely from RenderStyleCodeBlock,
        ''' which SetRenderMethodDelegate swaps in for normal child rendering, so the URL is
        ''' computed at render time.
        ''' </summary>
        Private Function BuildStyleCodeBlock() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            codeBlock.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderStyleCodeBlock))
            Return codeBlock
        End Function

        ''' <summary>
        ''' Output is StyleBlockStart, then the web resource URL of the Metro skin sprite embedded
        ''' in the grid assembly, then StyleBlockEnd, giving one link tag whose href is that URL
        ''' followed by the style element; the three writes must stay in this order.
        ''' </summary>
        Private Sub RenderStyleCodeBlock(writer As HtmlTextWriter, parameterContainer As Control)
            writer.Write(StyleBlockStart)
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            writer.Write(StyleBlockEnd)
        End Sub

        ''' <summary>
        ''' onGridMenuClicked is attached to each row menu through OnClientItemClicking and matches
        ''' items by their visible text, so it must match the texts in BuildRootMenuItem; cancelling
        ''' a confirm stops the item's server postback and closes the item whose value is
        ''' "RootMenu". RefreshTables returns false only on cancel, which with the button's "return
        ''' RefreshTables();" stops that postback, and OpenAgentInstallerWindow opens a 650 by 395
        ''' window through the top frame.
        ''' </summary>
        Private Function BuildGridMenuScript() As LiteralControl
            Return New LiteralControl(
                vbCrLf &
                "<script type=""text/javascript"" language=""javascript"">" & vbCrLf &
                vbCrLf &
                "    function onGridMenuClicked(sender, eventArgs) {" & vbCrLf &
                "        var item = eventArgs.get_item();" & vbCrLf &
                vbCrLf &
                "        // ¿ is used so we can extract multiple values" & vbCrLf &
                "        // Arg(0) = ADDomainID " & vbCrLf &
                "        " & vbCrLf &
                "        if (item.get_text() == 'Delete') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to delete the selected Site Location?"";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed) {" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "                sender.findItemByValue(""RootMenu"").close();" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "        if (item.get_text() == 'Refresh Remote Tables') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to refresh all the tables at the remote site? If so, click the 'Refresh Grid' button to below to monitor progress."";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed) {" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "                sender.findItemByValue(""RootMenu"").close();" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                "       " & vbCrLf &
                "    function RefreshGrid() {" & vbCrLf &
                "        $(document).ready(function () {" & vbCrLf &
                "            displayPopupMessage('Grid Has Been Refreshed');" & vbCrLf &
                "        });" & vbCrLf &
                "    }" & vbCrLf &
                "    " & vbCrLf &
                "    function RefreshTables() {" & vbCrLf &
                "        var alertMessage = ""Are you sure you want to refresh all tables for all Remote Site Locations?"";" & vbCrLf &
                "        var proceed = confirm(alertMessage);" & vbCrLf &
                "        if (!proceed) {" & vbCrLf &
                "            return false;" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function OpenAgentInstallerWindow() {" & vbCrLf &
                "        var strURL = '/admin/sitelocations/agentinstaller.aspx';" & vbCrLf &
                "        top.openMyRadWindow(strURL, 650, 395);" & vbCrLf &
                "    }" & vbCrLf &
                "</script>" & vbCrLf)
        End Function

        ''' <summary>
        ''' Wraps the grid menu script so it is the code block's only child; the block is kept in
        ''' the inherited RadCodeBlock1 member.
        ''' </summary>
        Private Function BuildRadCodeBlock1() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = codeBlock
            parser.AddParsedSubObject(BuildGridMenuScript())
            Return codeBlock
        End Function

        ''' <summary>
        ''' Children render in the order added: two site stylesheets, the jQuery and library
        ''' scripts, an empty title, litHead, the skin style block and the menu script; because the
        ''' style block comes after the stylesheets, its rules win over earlier ones of equal
        ''' specificity.
        ''' </summary>
        Private Function BuildHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildStylesheetLink("~/App_Themes/stylesheet-8000.css"))
            parser.AddParsedSubObject(BuildStylesheetLink("~/App_Themes/Menu.Metro.css"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-3.4.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8692.min.js""></script>" & vbCrLf))
            parser.AddParsedSubObject(New HtmlTitle())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(BuildStyleCodeBlock())
            parser.AddParsedSubObject(BuildRadCodeBlock1())
            Return head
        End Function

        ''' <summary>
        ''' AsyncPostBackTimeout is in seconds, so partial postbacks may run for up to one hour; the
        ''' script manager must sit in the form before the AJAX manager and panel that depend on it,
        ''' which BuildForm1 keeps.
        ''' </summary>
        Private Function BuildRadScriptManager1() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        ''' <summary>
        ''' Updated control with the default render mode, so the wrapper the AJAX manager places
        ''' around it is a block element.
        ''' </summary>
        Private Function NewUpdatedControl(controlID As String) As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = controlID
            Return updated
        End Function

        ''' <summary>
        ''' Inline render mode wraps the updated control in a span rather than a div, so the link
        ''' buttons it is used for stay on one line with their separators.
        ''' </summary>
        Private Function NewInlineUpdatedControl(controlID As String) As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = controlID
            updated.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
            Return updated
        End Function

        ''' <summary>
        ''' Each AJAX setting maps a control that starts a partial postback to the controls redrawn
        ''' afterwards: the grid redraws itself, and each refresh button redraws itself and the
        ''' grid; the timeout is set as a plain attribute, not through a typed property.
        ''' </summary>
        Private Function BuildRadAjaxManager1() As RadAjaxManager
            Dim ajaxManager As New RadAjaxManager()
            RadAjaxManager1 = ajaxManager
            ajaxManager.ApplyStyleSheetSkin(Me)
            ajaxManager.ID = "RadAjaxManager1"
            CType(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")

            Dim gridSetting As New AjaxSetting()
            gridSetting.AjaxControlID = "RadGrid1"
            gridSetting.UpdatedControls.Add(NewUpdatedControl("RadGrid1"))
            ajaxManager.AjaxSettings.Add(gridSetting)

            Dim refreshGridSetting As New AjaxSetting()
            refreshGridSetting.AjaxControlID = "RefreshGridButton"
            refreshGridSetting.UpdatedControls.Add(NewInlineUpdatedControl("RefreshGridButton"))
            refreshGridSetting.UpdatedControls.Add(NewInlineUpdatedControl("RadGrid1"))
            ajaxManager.AjaxSettings.Add(refreshGridSetting)

            Dim refreshTablesSetting As New AjaxSetting()
            refreshTablesSetting.AjaxControlID = "RefreshTablesButton"
            refreshTablesSetting.UpdatedControls.Add(NewInlineUpdatedControl("RefreshTablesButton"))
            refreshTablesSetting.UpdatedControls.Add(NewInlineUpdatedControl("RadGrid1"))
            ajaxManager.AjaxSettings.Add(refreshTablesSetting)

            Return ajaxManager
        End Function

        ''' <summary>
        ''' Title icon shown before the "Remote Site Locations" heading text; baseline alignment
        ''' keeps it level with that text.
        ''' </summary>
        Private Function BuildImage2() As WebControls.Image
            Dim image As New WebControls.Image()
            Image2 = image
            image.ApplyStyleSheetSkin(Me)
            image.ID = "Image2"
            image.ImageUrl = "~/images/black-building-16.png"
            image.ImageAlign = WebControls.ImageAlign.Baseline
            Return image
        End Function

        ''' <summary>
        ''' Static div of introductory text above the grid, stored in the inherited ADAuthentication
        ''' member; it has no data binding.
        ''' </summary>
        Private Function BuildADAuthentication() As HtmlGenericControl
            Dim panel As New HtmlGenericControl("div")
            ADAuthentication = panel
            panel.ID = "ADAuthentication"
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(
                vbCrLf &
                "        Below are all the Remote Sites where an Agent can be deployed to perform Account Discoveries, Password Resets, and Account and Host Heartbeats.<br /><br />" & vbCrLf &
                "        This feature is designed for sites that are not part of your standard internal network, and are either separated via the Internet, or a firewalled environment.<br /><br />" & vbCrLf &
                "    "))
            Return panel
        End Function

        ''' <summary>
        ''' Item Text is compared by the client script, so "Delete" and "Refresh Remote Tables" must
        ''' keep their exact wording for their confirm prompts to appear; the inline cursor style
        ''' shows a hand over each item.
        ''' </summary>
        Private Function BuildMenuItem(text As String, imageUrl As String) As RadMenuItem
            Dim item As New RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = text
            item.ImageUrl = imageUrl
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        ''' <summary>
        ''' The root item has PostBack False, so clicking it only opens its drop-down of four
        ''' actions and never reaches the server; its Value "RootMenu" is what the client script
        ''' looks up to close the drop-down after a cancel, and the offsets move the drop-down 1
        ''' pixel right and 2 pixels down.
        ''' </summary>
        Private Function BuildRootMenuItem() As RadMenuItem
            Dim rootItem As New RadMenuItem()
            rootItem.ApplyStyleSheetSkin(Me)
            rootItem.GroupSettings.OffsetY = 2
            rootItem.GroupSettings.OffsetX = 1
            rootItem.PostBack = False
            CType(rootItem, IAttributeAccessor).SetAttribute("style", "height:18px; margin-top: -2px; cursor: pointer;")
            rootItem.ImageUrl = "~/images/action3.png"
            rootItem.HoveredImageUrl = "~/images/action3_hover.png"
            rootItem.ExpandedImageUrl = "~/images/action3_expanded.png"
            rootItem.Value = "RootMenu"
            rootItem.Items.Add(BuildMenuItem("Clear All Progress Indicators", "~/images/black-clean-16.png"))
            rootItem.Items.Add(BuildMenuItem("Delete", "~/images/black-delete-16.png"))
            rootItem.Items.Add(BuildMenuItem("Refresh Remote Tables", "~/images/black-sync-16.png"))
            rootItem.Items.Add(BuildMenuItem("View Agent Installer Instructions", "~/images/black-installer-16.png"))
            Return rootItem
        End Function

        ''' <summary>
        ''' A new menu is built for every grid row by the actions template, so each row has its own
        ''' RadMenu1, unique within that row's naming container; the 1 ms animations make opening
        ''' and closing instant, transparent colors leave only the action image visible, and
        ''' server-side clicks go to the inherited RadMenu1_ItemClick.
        ''' </summary>
        Private Function BuildRadMenu1() As RadMenu
            Dim menu As New RadMenu()
            menu.TemplateControl = Me
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "RadMenu1"
            menu.Skin = "Metro"
            CType(menu, IAttributeAccessor).SetAttribute("style", "padding-left: 15px; z-index: 10;")
            menu.OnClientItemClicking = "onGridMenuClicked"
            menu.BorderColor = Drawing.Color.Transparent
            menu.BackColor = Drawing.Color.Transparent
            menu.ForeColor = Drawing.Color.Transparent
            menu.ClickToOpen = True
            menu.ExpandAnimation.Duration = 1
            menu.CollapseAnimation.Duration = 1
            menu.Items.Add(BuildRootMenuItem())
            AddHandler menu.ItemClick, AddressOf RadMenu1_ItemClick
            Return menu
        End Function

        ''' <summary>
        ''' Called by the template builder each time a grid row is created, placing one row menu
        ''' between two whitespace literals.
        ''' </summary>
        Private Sub BuildActionsTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildRadMenu1())
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "                    "))
        End Sub

        ''' <summary>
        ''' Actions column built from a compiled template with no value-extraction method, so it
        ''' supports one-way binding only; filtering is off and header and cells are fixed at 60
        ''' pixels.
        ''' </summary>
        Private Function BuildActionsColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildActionsTemplate), Nothing)
            column.UniqueName = "ActionsColumn"
            column.HeaderText = "Actions"
            column.AllowFiltering = False
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.HeaderStyle.Width = New WebControls.Unit(60.0, WebControls.UnitType.Pixel)
            column.ItemStyle.Width = New WebControls.Unit(60.0, WebControls.UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' DataBoundLiteralControl(1, 1) holds one static and one bound string and renders static 0
        ''' then bound 0, so each cell outputs a newline and indent followed by the row's SiteID.
        ''' </summary>
        Private Sub BuildSiteIDTemplate(container As Control)
            Dim siteIDLiteral As New DataBoundLiteralControl(1, 1)
            siteIDLiteral.TemplateControl = Me
            siteIDLiteral.SetStaticString(0, vbCrLf & "            ")
            AddHandler siteIDLiteral.DataBinding, AddressOf SiteIDLiteral_DataBinding
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(siteIDLiteral)
        End Sub

        ''' <summary>
        ''' Eval reads SiteID from the current row; Convert.ToString with the current culture turns
        ''' a DBNull or missing value into an empty string rather than throwing.
        ''' </summary>
        Private Sub SiteIDLiteral_DataBinding(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Eval("SiteID"), Globalization.CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' The SiteID column is built but hidden (Visible False), so it takes no space until
        ''' something sets it visible; its red header and cell colors show only then, and DataType
        ''' Integer makes sorting numeric.
        ''' </summary>
        Private Function BuildSiteIDColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSiteIDTemplate), Nothing)
            column.DataField = "SiteID"
            column.UniqueName = "SiteID"
            column.SortExpression = "SiteID"
            column.HeaderText = "SiteID"
            column.DataType = GetType(Integer)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.ForeColor = Drawing.Color.FromArgb(255, 51, 51)
            column.HeaderStyle.Width = New WebControls.Unit(100.0, WebControls.UnitType.Pixel)
            column.ItemStyle.Width = New WebControls.Unit(100.0, WebControls.UnitType.Pixel)
            column.ItemStyle.ForeColor = Drawing.Color.FromArgb(255, 51, 51)
            column.Visible = False
            Return column
        End Function

        ''' <summary>
        ''' Each row's link renders the HTML-encoded site name and, when clicked, posts back an item
        ''' command named "EditSite" with the row's SiteID as its argument; the ID LinkButton1
        ''' repeats per row, unique within each row's naming container.
        ''' </summary>
        Private Function BuildSiteLinkButton() As WebControls.LinkButton
            Dim linkButton As New WebControls.LinkButton()
            linkButton.TemplateControl = Me
            linkButton.ApplyStyleSheetSkin(Me)
            linkButton.ID = "LinkButton1"
            linkButton.CssClass = "GridHyperlink"
            linkButton.CommandName = "EditSite"
            Dim siteLocationLiteral As New DataBoundLiteralControl(1, 1)
            AddHandler siteLocationLiteral.DataBinding, AddressOf SiteLocationLiteral_DataBinding
            Dim parser As IParserAccessor = linkButton
            parser.AddParsedSubObject(siteLocationLiteral)
            AddHandler linkButton.DataBinding, AddressOf SiteLinkButton_DataBinding
            Return linkButton
        End Function

        ''' <summary>
        ''' HtmlEncode keeps characters such as &lt; or &amp; in a site name from being read as
        ''' markup.
        ''' </summary>
        Private Sub SiteLocationLiteral_DataBinding(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("SiteLocation")))
        End Sub

        ''' <summary>
        ''' SiteID is turned into text with the current culture so the command handler receives it
        ''' as the CommandArgument string; for SiteID 42 the argument is "42".
        ''' </summary>
        Private Sub SiteLinkButton_DataBinding(sender As Object, e As EventArgs)
            Dim linkButton As WebControls.LinkButton = DirectCast(sender, WebControls.LinkButton)
            linkButton.CommandArgument = Convert.ToString(Eval("SiteID"), Globalization.CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Per-row progress marker with a fixed tooltip; its image is chosen only when the row
        ''' binds, in InProgressImage_DataBinding.
        ''' </summary>
        Private Function BuildInProgressImage() As WebControls.Image
            Dim image As New WebControls.Image()
            image.TemplateControl = Me
            image.ApplyStyleSheetSkin(Me)
            image.ID = "InProgressImage"
            image.BorderWidth = New WebControls.Unit(0.0, WebControls.UnitType.Pixel)
            image.ToolTip = "Refreshing Remote Site Locations data tables."
            CType(image, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler image.DataBinding, AddressOf InProgressImage_DataBinding
            Return image
        End Function

        ''' <summary>
        ''' The image must sit in a grid row template, since BindingContainer is cast to GridItem;
        ''' when the row's RefreshTables field equals "True" the animated progress.gif is shown,
        ''' otherwise spacer.gif keeps the same place.
        ''' </summary>
        Private Sub InProgressImage_DataBinding(sender As Object, e As EventArgs)
            Dim image As WebControls.Image = DirectCast(sender, WebControls.Image)
            Dim gridItem As GridItem = DirectCast(image.BindingContainer, GridItem)
            image.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(gridItem.DataItem, "RefreshTables") = "True", "~/images/progress.gif", "~/images/spacer.gif"), Globalization.CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Cell layout: site link, two non-breaking spaces, then the refresh progress image, so the
        ''' spinner appears right after the site name.
        ''' </summary>
        Private Sub BuildSiteLocationTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "            "))
            parser.AddParsedSubObject(BuildSiteLinkButton())
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "            &nbsp;&nbsp;"))
            parser.AddParsedSubObject(BuildInProgressImage())
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "            "))
        End Sub

        ''' <summary>
        ''' DataField and SortExpression let the grid sort this column by SiteLocation even though
        ''' cells render through the template.
        ''' </summary>
        Private Function BuildSiteLocationColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSiteLocationTemplate), Nothing)
            column.UniqueName = "SiteLocation"
            column.DataField = "SiteLocation"
            column.SortExpression = "SiteLocation"
            column.HeaderText = "Site Location"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            Return column
        End Function

        ''' <summary>
        ''' Health image without a fixed URL or tooltip; both are set per row by
        ''' AgentHealthImage_DataBinding.
        ''' </summary>
        Private Function BuildAgentHealthImage() As WebControls.Image
            Dim image As New WebControls.Image()
            image.TemplateControl = Me
            image.ApplyStyleSheetSkin(Me)
            image.ID = "AgentHealthImage"
            image.BorderWidth = New WebControls.Unit(0.0, WebControls.UnitType.Pixel)
            CType(image, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler image.DataBinding, AddressOf AgentHealthImage_DataBinding
            Return image
        End Function

        ''' <summary>
        ''' The field is turned into text before the comparison, so a Boolean True gives "True" and
        ''' status-error.png, while False or a DBNull (empty text) gives status-okay.png; the
        ''' tooltip text comes from the row's AgentHealthTooltip field.
        ''' </summary>
        Private Sub AgentHealthImage_DataBinding(sender As Object, e As EventArgs)
            Dim image As WebControls.Image = DirectCast(sender, WebControls.Image)
            Dim gridItem As GridItem = DirectCast(image.BindingContainer, GridItem)
            image.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(gridItem.DataItem, "AgentHeartbeatIssue").ToString() = "True", "~/images/status-error.png", "~/images/status-okay.png"), Globalization.CultureInfo.CurrentCulture)
            image.ToolTip = Convert.ToString(Eval("AgentHealthTooltip"), Globalization.CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Places the single health image between whitespace literals inside each cell.
        ''' </summary>
        Private Sub BuildAgentHealthTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildAgentHealthImage())
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "            "))
        End Sub

        ''' <summary>
        ''' Sorting uses AgentHeartbeatIssue, so rows group by issue flag rather than by tooltip
        ''' text; only the header width is fixed at 100 pixels.
        ''' </summary>
        Private Function BuildAgentHealthColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildAgentHealthTemplate), Nothing)
            column.UniqueName = "AgentHeartbeatIssue"
            column.DataField = "AgentHeartbeatIssue"
            column.SortExpression = "AgentHeartbeatIssue"
            column.HeaderText = "Agent Health"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.Width = New WebControls.Unit(100.0, WebControls.UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' Bound date column rendered by the grid itself, with no template; the filter width,
        ''' filter function and AutoPostBackOnFilter take effect only if filtering by column is
        ''' enabled, and BuildMasterTableView turns it off.
        ''' </summary>
        Private Function BuildAgentHeartbeatTimeColumn() As GridDateTimeColumn
            Dim column As New GridDateTimeColumn()
            column.DataField = "AgentHeartbeatTime"
            column.SortExpression = "AgentHeartbeatTime"
            column.UniqueName = "AgentHeartbeatTime"
            column.HeaderText = "Last Agent Poll Time"
            column.DataType = GetType(DateTime)
            column.ItemStyle.Width = New WebControls.Unit(175.0, WebControls.UnitType.Pixel)
            column.HeaderStyle.Width = New WebControls.Unit(175.0, WebControls.UnitType.Pixel)
            column.FilterControlWidth = New WebControls.Unit(140.0, WebControls.UnitType.Pixel)
            column.AutoPostBackOnFilter = False
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' DataBoundLiteralControl(2, 1) renders static 0, bound 0, static 1, so the build number
        ''' sits between two newline-and-indent strings.
        ''' </summary>
        Private Sub BuildAgentBuildNoTemplate(container As Control)
            Dim buildNoLiteral As New DataBoundLiteralControl(2, 1)
            buildNoLiteral.TemplateControl = Me
            buildNoLiteral.SetStaticString(0, vbCrLf & "                ")
            buildNoLiteral.SetStaticString(1, vbCrLf & "            ")
            AddHandler buildNoLiteral.DataBinding, AddressOf AgentBuildNoLiteral_DataBinding
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(buildNoLiteral)
        End Sub

        ''' <summary>
        ''' Build number is written as culture-formatted text; a DBNull value renders as nothing.
        ''' </summary>
        Private Sub AgentBuildNoLiteral_DataBinding(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Eval("AgentBuildNo"), Globalization.CultureInfo.CurrentCulture))
        End Sub

        Private Function BuildAgentBuildNoColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildAgentBuildNoTemplate), Nothing)
            column.UniqueName = "AgentBuildNo"
            column.DataField = "AgentBuildNo"
            column.SortExpression = "AgentBuildNo"
            column.HeaderText = "Agent Build No"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            Return column
        End Function

        Private Sub BuildInstalledOnTemplate(container As Control)
            ' Only the bound slot is filled, and no static strings are set, so each cell renders
            ' the encoded InstalledOn text alone.
            Dim installedOnLiteral As New DataBoundLiteralControl(1, 1)
            installedOnLiteral.TemplateControl = Me
            AddHandler installedOnLiteral.DataBinding, AddressOf InstalledOnLiteral_DataBinding
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(installedOnLiteral)
        End Sub

        Private Sub InstalledOnLiteral_DataBinding(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            ' InstalledOn is turned to text and HTML-encoded before it is written. A null value
            ' comes as DBNull, whose text is empty.
            literal.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("InstalledOn").ToString()))
        End Sub

        ''' <summary>
        ''' DataType String makes sorting and filtering compare InstalledOn as text, not as dates;
        ''' Contains with AutoPostBackOnFilter would post back on each filter entry if filtering
        ''' were enabled.
        ''' </summary>
        Private Function BuildInstalledOnColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildInstalledOnTemplate), Nothing)
            column.DataField = "InstalledOn"
            column.UniqueName = "InstalledOn"
            column.SortExpression = "InstalledOn"
            column.HeaderText = "Installed On"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' Shared by all four duration columns; the lambdas capture durationField and
        ''' inProgressField, so each column's cells read their own pair of fields. When the
        ''' in-progress field is "True" the duration span is hidden and the image shows
        ''' progress.gif; otherwise the span shows the duration and the image is a blank spacer. For
        ''' example, DiscoveryInProgress "False" with DiscoveryDuration "00:02:10" shows "00:02:10".
        ''' </summary>
        Private Sub BuildDurationTemplate(container As Control, durationField As String, inProgressField As String, panelID As String, imageID As String)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "                "))

            Dim durationPanel As New HtmlGenericControl("span")
            durationPanel.TemplateControl = Me
            ' panelID comes from the caller and must differ from imageID, since both live in the
            ' same row naming container.
            durationPanel.ID = panelID
            Dim durationLiteral As New DataBoundLiteralControl(1, 1)
            AddHandler durationLiteral.DataBinding,
                Sub(sender As Object, e As EventArgs)
                    Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
                    literal.SetDataBoundString(0, Convert.ToString(Eval(durationField), Globalization.CultureInfo.CurrentCulture))
                End Sub
            Dim panelParser As IParserAccessor = durationPanel
            panelParser.AddParsedSubObject(durationLiteral)
            AddHandler durationPanel.DataBinding,
                Sub(sender As Object, e As EventArgs)
                    Dim panel As HtmlGenericControl = DirectCast(sender, HtmlGenericControl)
                    Dim gridItem As GridItem = DirectCast(panel.BindingContainer, GridItem)
                    ' The IIf gives "False" when the row is in progress and "True" otherwise, so
                    ' CBool sets Visible to the opposite of the in-progress flag; a span with
                    ' Visible False is not rendered at all.
                    panel.Visible = CBool(IIf(DataBinder.Eval(gridItem.DataItem, inProgressField) = "True", "False", "True"))
                End Sub
            parser.AddParsedSubObject(durationPanel)

            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "                "))

            Dim progressImage As New WebControls.Image()
            progressImage.TemplateControl = Me
            progressImage.ApplyStyleSheetSkin(Me)
            progressImage.ID = imageID
            progressImage.BorderWidth = New WebControls.Unit(0.0, WebControls.UnitType.Pixel)
            CType(progressImage, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler progressImage.DataBinding,
                Sub(sender As Object, e As EventArgs)
                    Dim image As WebControls.Image = DirectCast(sender, WebControls.Image)
                    Dim gridItem As GridItem = DirectCast(image.BindingContainer, GridItem)
                    ' Same test as the span above, inverted: the spinner shows exactly when the
                    ' duration text is hidden.
                    image.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(gridItem.DataItem, inProgressField) = "True", "~/images/progress.gif", "~/images/spacer.gif"), Globalization.CultureInfo.CurrentCulture)
                End Sub
            parser.AddParsedSubObject(progressImage)

            parser.AddParsedSubObject(NewTemplateLiteral(vbCrLf & "            "))
        End Sub

        ''' <summary>
        ''' durationField serves as UniqueName, DataField and SortExpression, so each call must pass
        ''' a different field to keep column names unique; each call builds its own lambda, so the
        ''' four templates do not share arguments.
        ''' </summary>
        Private Function BuildDurationColumn(durationField As String, headerText As String, inProgressField As String, panelID As String, imageID As String) As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(
                New BuildTemplateMethod(Sub(container As Control) BuildDurationTemplate(container, durationField, inProgressField, panelID, imageID)),
                Nothing)
            column.UniqueName = durationField
            column.DataField = durationField
            column.SortExpression = durationField
            column.HeaderText = headerText
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            Return column
        End Function

        ''' <summary>
        ''' Columns appear in the order added; the four duration columns pass distinct span and
        ''' image IDs, which must stay distinct because they share each row's naming container.
        ''' </summary>
        Private Sub BuildGridColumns(columns As GridColumnCollection)
            columns.Add(BuildActionsColumn())
            columns.Add(BuildSiteIDColumn())
            columns.Add(BuildSiteLocationColumn())
            columns.Add(BuildAgentHealthColumn())
            columns.Add(BuildAgentHeartbeatTimeColumn())
            columns.Add(BuildAgentBuildNoColumn())
            columns.Add(BuildInstalledOnColumn())
            columns.Add(BuildDurationColumn("DiscoveryDuration", "Last Discovery Duration", "DiscoveryInProgress", "DiscoveryDurationDIV", "DiscoveryInProgressImage"))
            columns.Add(BuildDurationColumn("AccountHeartbeatDuration", "Last Account Heartbeat Duration", "AccountHeartbeatInProgress", "AccountHeartbeatDurationDIV", "AccountHeartbeatInProgressImage"))
            columns.Add(BuildDurationColumn("HostHeartbeatDuration", "Last Host Heartbeat Duration", "HostHeartbeatInProgress", "HostHeartbeatDurationDIV", "HostHeartbeatDurationInProgressImage"))
            columns.Add(BuildDurationColumn("PasswordResetDuration", "Last Password Reset Duration", "PasswordResetInProgress", "PasswordResetDurationDurationDIV", "PasswordResetDurationInProgressImage"))
        End Sub

        ''' <summary>
        ''' DataKeyNames keeps six values per row on the server, so handlers can read a row's
        ''' SiteID, name and four in-progress flags without reading cells; only SiteID and
        ''' SiteLocation are sent to client script. Filtering by column is off for the whole table.
        ''' </summary>
        Private Sub BuildMasterTableView(tableView As GridTableView)
            tableView.DataKeyNames = New String() {"SiteID", "SiteLocation", "DiscoveryInProgress", "AccountHeartbeatInProgress", "HostHeartbeatInProgress", "PasswordResetInProgress"}
            tableView.ClientDataKeyNames = New String() {"SiteID", "SiteLocation"}
            tableView.AllowFilteringByColumn = False
            tableView.PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
            BuildGridColumns(tableView.Columns)
        End Sub

        ''' <summary>
        ''' Columns can be dragged to new positions, with the reorder applied by the server
        ''' (ReorderColumnsOnClient False) and columns moved rather than swapped; rows cannot be
        ''' selected, columns can be resized without growing the grid, and a resize applies on
        ''' release, not while dragging.
        ''' </summary>
        Private Sub BuildClientSettings(settings As GridClientSettings)
            settings.AllowColumnsReorder = True
            settings.ReorderColumnsOnClient = False
            settings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
            settings.EnableRowHoverStyle = True
            settings.Selecting.AllowRowSelect = False
            settings.Resizing.AllowResizeToFit = True
            settings.Resizing.AllowColumnResize = True
            settings.Resizing.AllowRowResize = False
            settings.Resizing.ResizeGridOnColumnResize = False
            settings.Resizing.ClipCellContentOnResize = False
            settings.Resizing.EnableRealTimeResize = False
        End Sub

        ''' <summary>
        ''' Filter menu uses the Metro skin and a 200 ms OutQuint collapse; it appears only where
        ''' filtering is enabled.
        ''' </summary>
        Private Sub BuildFilterMenu(filterMenu As GridFilterMenu)
            filterMenu.Skin = "Metro"
            filterMenu.EnableTheming = True
            filterMenu.CollapseAnimation.Type = AnimationType.OutQuint
            filterMenu.CollapseAnimation.Duration = 200
        End Sub

        ''' <summary>
        ''' Grid stored in the inherited RadGrid1 member; AutoGenerateColumns False means only the
        ''' columns from BuildGridColumns appear, and PageSize 10 matches the first page size
        ''' offered in the grid actions combo box. The AllowColumnResize attribute is set as a plain
        ''' attribute, separate from the Resizing settings in BuildClientSettings.
        ''' </summary>
        Private Function BuildRadGrid1() As RadGrid
            Dim grid As New RadGrid()
            RadGrid1 = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.Skin = "Metro"
            grid.AutoGenerateColumns = False
            CType(grid, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
            grid.PageSize = 10
            grid.ShowStatusBar = True
            grid.EnableLinqExpressions = False
            BuildMasterTableView(grid.MasterTableView)
            grid.GroupingSettings.CaseSensitive = False
            BuildClientSettings(grid.ClientSettings)
            BuildFilterMenu(grid.FilterMenu)
            Return grid
        End Function

        ''' <summary>
        ''' RefreshGrid() runs first and never returns false, so the postback always continues; the
        ''' AJAX setting for this button then redraws the button and the grid.
        ''' </summary>
        Private Function BuildRefreshGridButton() As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            RefreshGridButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "RefreshGridButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            button.OnClientClick = "RefreshGrid();"
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Refresh Grid"))
            Return button
        End Function

        ''' <summary>
        ''' Plain postback link with validation off; no client script or AJAX setting is attached to
        ''' it here.
        ''' </summary>
        Private Function BuildAddButton() As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            AddButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "AddButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Add Remote Site"))
            Return button
        End Function

        ''' <summary>
        ''' The "return" makes the confirm in RefreshTables able to cancel the click: false on
        ''' cancel stops the postback, and any other result lets it run.
        ''' </summary>
        Private Function BuildRefreshTablesButton() As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            RefreshTablesButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "RefreshTablesButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            button.OnClientClick = "return RefreshTables();"
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Refresh All Remote Tables"))
            Return button
        End Function

        ''' <summary>
        ''' Plain postback link with validation off and no client script; what it toggles is decided
        ''' by server code.
        ''' </summary>
        Private Function BuildToggleAPIIDsButton() As WebControls.LinkButton
            Dim button As New WebControls.LinkButton()
            ToggleAPIIDsButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ToggleAPIIDsButton"
            button.CssClass = "stLink"
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Toggle Visibility of IDs"))
            Return button
        End Function

        ''' <summary>
        ''' Builds one combo entry; Value, not Text, carries the action, so entries are told apart
        ''' by "Save" or by a page size string.
        ''' </summary>
        Private Function BuildComboBoxItem(text As String, value As String, imageUrl As String) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = text
            item.Value = value
            item.ImageUrl = imageUrl
            Return item
        End Function

        ''' <summary>
        ''' AutoPostBack posts back on every selection change, after the client handler
        ''' GridActionsIndexChanging runs; the italic first item carries no Value and is listed
        ''' first, so it shows before any choice, and the values "10" to "50" name page sizes while
        ''' "0" is used for All Records.
        ''' </summary>
        Private Function BuildGridActionsComboBox() As RadComboBox
            Dim comboBox As New RadComboBox()
            GridActionsComboBox = comboBox
            comboBox.ApplyStyleSheetSkin(Me)
            comboBox.ID = "GridActionsComboBox"
            comboBox.Skin = "Metro"
            comboBox.Width = New WebControls.Unit(160.0, WebControls.UnitType.Pixel)
            comboBox.AutoPostBack = True
            comboBox.OnClientSelectedIndexChanging = "GridActionsIndexChanging"

            Dim headerItem As New RadComboBoxItem()
            headerItem.ApplyStyleSheetSkin(Me)
            headerItem.Text = "Grid Layout Actions..."
            headerItem.Font.Italic = True
            comboBox.Items.Add(headerItem)
            comboBox.Items.Add(BuildComboBoxItem("Save Grid Layout", "Save", "/images/black-save-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to 10 Records", "10", "/images/black-bars-10-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to 20 Records", "20", "/images/black-bars-20-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to 30 Records", "30", "/images/black-bars-30-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to 40 Records", "40", "/images/black-bars-40-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to 50 Records", "50", "/images/black-bars-50-16.png"))
            comboBox.Items.Add(BuildComboBoxItem("Reset to All Records", "0", "/images/black-bars-all-16.png"))
            Return comboBox
        End Function

        ''' <summary>
        ''' display:inline keeps the combo box on the same line as the link buttons and their
        ''' separators.
        ''' </summary>
        Private Function BuildGridActions() As HtmlGenericControl
            Dim panel As New HtmlGenericControl("div")
            GridActions = panel
            panel.ID = "GridActions"
            CType(panel, IAttributeAccessor).SetAttribute("style", "display:inline;")
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildGridActionsComboBox())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return panel
        End Function

        ''' <summary>
        ''' The literals open innerPageContainer, paddingContainer and the title div, then a
        ''' margin-top div around the buttons; the final literal closes the last three of these, so
        ''' markup split across literals must stay balanced when any part is edited. The panel fills
        ''' its container and is stored in the inherited MainPanel member.
        ''' </summary>
        Private Function BuildMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New WebControls.Unit(100.0, WebControls.UnitType.Percentage)
            panel.Height = New WebControls.Unit(100.0, WebControls.UnitType.Percentage)
            panel.CssClass = "mainPanel"

            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(
                vbCrLf &
                "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                "         <div class=""title"">"))
            parser.AddParsedSubObject(BuildImage2())
            parser.AddParsedSubObject(New LiteralControl(
                "&nbsp;Remote Site Locations</div> " & vbCrLf &
                "    <div class=""line"" style=""width: 240px;""></div>  " & vbCrLf &
                "    "))
            parser.AddParsedSubObject(BuildADAuthentication())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "     "))
            parser.AddParsedSubObject(BuildRadGrid1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""margin-top: 8px;"">" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildRefreshGridButton())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildAddButton())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildRefreshTablesButton())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildToggleAPIIDsButton())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildGridActions())
            parser.AddParsedSubObject(New LiteralControl(
                vbCrLf &
                "    </div>" & vbCrLf &
                "    </div>" & vbCrLf &
                "            </div>" & vbCrLf &
                "    "))
            Return panel
        End Function

        ''' <summary>
        ''' The script manager is added before the AJAX manager and the main panel, because both
        ''' need it on the page first; outerPageContainer wraps the main panel.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildRadAjaxManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf & vbCrLf & "    "))
            Return form
        End Function

        ''' <summary>
        ''' View state is always encrypted for this page; InitializeCulture runs before any child is
        ''' created, so culture-dependent work during building sees the page's culture, and children
        ''' are added in document order: doctype and html tag, head, body, form, closing tags.
        ''' </summary>
        Private Sub BuildControlTree(page As admin_sitelocations_default_aspx)
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' The base runs first, then the tree is built; ValidateInput turns on request validation,
        ''' so form, query string and cookie values containing markup raise an error when first read
        ''' instead of reaching page code.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns the same constant for every instance of this page type.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 209050284
        End Function

    End Class

End Namespace
