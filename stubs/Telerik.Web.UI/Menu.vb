' Stand-in for Telerik.Web.UI's RadMenu, written from this project's callers alone. It renders
' its items as nested lists; a root item with ClickToOpen opens its child items, and choosing
' a child item calls OnClientItemClicking in the browser, then posts back to raise ItemClick.

Namespace Telerik.Web.UI

    Public Class MenuItemGroupSettings
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
    End Class

    Public Class RadMenuItem
        Inherits WebControl

        Public Property Text As String
        Public Property Value As String
        Public Property ImageUrl As String
        Public Property HoveredImageUrl As String
        Public Property ExpandedImageUrl As String
        Public Property FocusedCssClass As String
        Public Property PostBack As Boolean = True
        Public ReadOnly Property GroupSettings As New MenuItemGroupSettings()
        Public ReadOnly Property Items As New List(Of RadMenuItem)()
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As RadMenuItem

        Public Sub New(item As RadMenuItem)
            Me.Item = item
        End Sub
    End Class

    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

        Public Property Skin As String
        Public Property ClickToOpen As Boolean
        Public Property OnClientItemClicking As String
        Public ReadOnly Property ExpandAnimation As New AnimationSettings()
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
        Public ReadOnly Property Items As New List(Of RadMenuItem)()

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        ' Every item in document order; a postback names its item by its place in this list.
        Private Function AllItems() As List(Of RadMenuItem)
            Dim all As New List(Of RadMenuItem)()
            AddItems(Items, all)
            Return all
        End Function

        Private Shared Sub AddItems(group As List(Of RadMenuItem), all As List(Of RadMenuItem))
            For Each item As RadMenuItem In group
                all.Add(item)
                AddItems(item.Items, all)
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent ItemClick(Me, New RadMenuEventArgs(AllItems()(CInt(eventArgument))))
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ClientScripts.Register(Page)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderItems(writer, Items, AllItems(), "")
        End Sub

        Private Sub RenderItems(writer As HtmlTextWriter, group As List(Of RadMenuItem), all As List(Of RadMenuItem), style As String)
            writer.Write("<ul class=""rmGroup""{0}>", style)
            For Each item As RadMenuItem In group
                Dim click As String = "return false;"
                ' Without ClickToOpen a parent item never shows its children, unlike Telerik,
                ' which opens them on hover.
                If ClickToOpen AndAlso item.Items.Count > 0 Then
                    click = "return RadMenu_toggle(this);"
                ElseIf item.PostBack Then
                    click = String.Format("return RadMenu_click(this, '{0}', function () {{ {1}; }});", OnClientItemClicking, Page.ClientScript.GetPostBackEventReference(Me, all.IndexOf(item).ToString()))
                End If
                writer.Write("<li data-value=""{0}""><a href=""#"" onclick=""{1}"">", HttpUtility.HtmlAttributeEncode(item.Value), HttpUtility.HtmlAttributeEncode(click))
                ' The alt text keeps an item without text visible and clickable while its image is absent.
                If Not String.IsNullOrEmpty(item.ImageUrl) Then writer.Write("<img src=""{0}"" alt=""{1}"" />", ResolveClientUrl(item.ImageUrl), If(String.IsNullOrEmpty(item.Text), "&#9660;", ""))
                writer.Write("{0}</a>", HttpUtility.HtmlEncode(item.Text))
                If item.Items.Count > 0 Then RenderItems(writer, item.Items, all, " style=""display: none;""")
                writer.Write("</li>")
            Next
            writer.Write("</ul>")
        End Sub

    End Class

End Namespace
