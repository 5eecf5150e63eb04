' Stand-in for Telerik.Web.UI's RadGrid, written from this project's callers alone. It binds a
' DataTable page by page, sorts it, instantiates each column's template in a row container,
' and raises the grid events that the page handles. Postbacks are full postbacks.

Namespace Telerik.Web.UI

    Public Enum GridPagerMode
        NextPrevAndNumeric
    End Enum

    Public Enum GridKnownFunction
        Contains
    End Enum

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(e As CommandEventArgs)
            MyBase.New(e)
        End Sub
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As GridItem

        Public Sub New(item As GridItem)
            Me.Item = item
        End Sub
    End Class

    ' A row of the grid: the naming and binding container of the templates in its cells.
    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Public Property DataItem As Object Implements IDataItemContainer.DataItem
        Public Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex
        Public Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
    End Class

    Public Class GridDataItem
        Inherits GridItem
    End Class

    Public MustInherit Class GridColumn
        Public Property UniqueName As String
        Public Property HeaderText As String
        Public Property DataField As String
        Public Property SortExpression As String
        Public Property DataType As Type
        Public Property Visible As Boolean = True
        Public Property AllowFiltering As Boolean = True
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction
        Public Property FilterControlWidth As Unit
        Public ReadOnly Property HeaderStyle As New TableItemStyle()
        Public ReadOnly Property ItemStyle As New TableItemStyle()

        Friend MustOverride Sub InitializeCell(cell As TableCell, dataItem As Object)
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        Public Property ItemTemplate As ITemplate

        Friend Overrides Sub InitializeCell(cell As TableCell, dataItem As Object)
            ItemTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridBoundColumn
        Inherits GridColumn

        Public Property DataFormatString As String = "{0}"

        Friend Overrides Sub InitializeCell(cell As TableCell, dataItem As Object)
            cell.Text = String.Format(DataFormatString, DataBinder.Eval(dataItem, DataField))
        End Sub
    End Class

    ''' <summary>
    ''' Only a plain bound column here, unlike Telerik's, which filters through a date picker.
    ''' </summary>
    Public Class GridDateTimeColumn
        Inherits GridBoundColumn
    End Class

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)

        Public Function FindByUniqueName(uniqueName As String) As GridColumn
            Return Find(Function(column) column.UniqueName = uniqueName)
        End Function
    End Class

    Public Class GridPagerStyle
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridTableView
        Public Property DataKeyNames As String()
        Public Property ClientDataKeyNames As String()
        ''' <summary>
        ''' No filter row is rendered, so this and the columns' filter settings have no effect,
        ''' unlike Telerik, which shows a filter box under each header.
        ''' </summary>
        Public Property AllowFilteringByColumn As Boolean
        Public ReadOnly Property PagerStyle As New GridPagerStyle()
        Public ReadOnly Property Columns As New GridColumnCollection()

        Public Function GetColumn(uniqueName As String) As GridColumn
            Return Columns.FindByUniqueName(uniqueName)
        End Function
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    Public Class GridSelecting
        Public Property AllowRowSelect As Boolean
    End Class

    Public Class GridResizing
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

    ' Client-side settings: kept as set, with nothing in the browser acting on them.
    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelecting()
        Public ReadOnly Property Resizing As New GridResizing()
    End Class

    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
    End Class

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer, IPostBackEventHandler

        Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemCommand(sender As Object, e As GridCommandEventArgs)
        ''' <summary>
        ''' Raised only for data rows here, unlike Telerik, which also raises it for header, footer
        ''' and pager items.
        ''' </summary>
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)

        Public Property DataSource As Object
        Public Property Skin As String
        Public Property AllowSorting As Boolean
        ''' <summary>
        ''' Kept but never acted on: no column is made from the data, unlike Telerik, which adds a
        ''' bound column for each data field when this is True.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean = True
        ''' <summary>
        ''' No status bar is rendered whatever this holds, unlike Telerik.
        ''' </summary>
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean = True
        Public ReadOnly Property MasterTableView As New GridTableView()
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings()
        Public ReadOnly Property ClientSettings As New GridClientSettings()
        Public ReadOnly Property FilterMenu As New GridFilterMenu()

        Private itemCount As Integer
        Private pageCount As Integer

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return MasterTableView.Columns
            End Get
        End Property

        ' Paging and the sort are kept in view state, so they hold across postbacks.
        Public Property AllowPaging As Boolean
            Get
                Return If(ViewState("AllowPaging"), False)
            End Get
            Set(value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return If(ViewState("PageSize"), 10)
            End Get
            Set(value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return If(ViewState("CurrentPageIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        Private Property Sort As String
            Get
                Return If(ViewState("Sort"), "")
            End Get
            Set(value As String)
                ViewState("Sort") = value
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        ''' <summary>
        ''' With Rebind here, NeedDataSource is raised on every request, unlike Telerik, which
        ''' raises it only when the grid needs data, such as its first binding, a page or sort
        ''' change, or a Rebind call.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' The rows are built on every request before postback events are raised, so that a
            ' control clicked inside a row is found again under the same ID.
            Rebind()
        End Sub

        Public Sub Rebind()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
            Controls.Clear()
            ' Only a DataTable binds here; Telerik also takes lists, DataSets and data source
            ' controls.
            Dim view As New DataView(CType(DataSource, DataTable), "", Sort, DataViewRowState.CurrentRows)
            itemCount = view.Count
            Dim first As Integer = 0
            Dim count As Integer = itemCount
            If AllowPaging Then
                pageCount = Math.Max(1, CInt(Math.Ceiling(itemCount / PageSize)))
                CurrentPageIndex = Math.Min(CurrentPageIndex, pageCount - 1)
                first = CurrentPageIndex * PageSize
                count = Math.Min(PageSize, itemCount - first)
            End If
            For index As Integer = 0 To count - 1
                Dim item As New GridDataItem()
                item.ID = "i" & index
                item.EnableViewState = False
                item.DataItem = view(first + index)
                item.DataItemIndex = first + index
                item.DisplayIndex = index
                Controls.Add(item)
                For Each column As GridColumn In Columns
                    Dim cell As New TableCell()
                    cell.ApplyStyle(column.ItemStyle)
                    item.Cells.Add(cell)
                    column.InitializeCell(cell, item.DataItem)
                Next
                item.DataBind()
                RaiseEvent ItemDataBound(Me, New GridItemEventArgs(item))
            Next
        End Sub

        ' A command raised inside a row, such as a LinkButton's, comes out as ItemCommand.
        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            If TypeOf args Is CommandEventArgs Then
                RaiseEvent ItemCommand(Me, New GridCommandEventArgs(CType(args, CommandEventArgs)))
                Return True
            End If
            Return False
        End Function

        ' The pager posts "Page$index" and a sortable header "Sort$expression".
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim parts As String() = eventArgument.Split("$"c)
            If parts(0) = "Page" Then
                CurrentPageIndex = CInt(parts(1))
            Else
                ' Sorting only toggles between ascending and descending, unlike Telerik, whose
                ' default natural sort brings a column back to unsorted on the third click.
                Sort = parts(1) & If(Sort = parts(1) & " ASC", " DESC", " ASC")
            End If
            Rebind()
        End Sub

        Private Function PostBackLink(text As String, argument As String) As String
            Return String.Format("<a href=""{0}"">{1}</a>", HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackClientHyperlink(Me, argument)), text)
        End Function

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.Write("<table class=""rgMasterTable RadGrid_{0}""><thead><tr>", Skin)
            For Each column As GridColumn In Columns
                If column.Visible Then
                    Dim header As New TableHeaderCell()
                    header.ApplyStyle(column.HeaderStyle)
                    header.CssClass = "rgHeader"
                    header.Text = HttpUtility.HtmlEncode(column.HeaderText)
                    If AllowSorting AndAlso Not String.IsNullOrEmpty(column.SortExpression) Then
                        header.Text = PostBackLink(header.Text, "Sort$" & column.SortExpression)
                    End If
                    header.RenderControl(writer)
                End If
            Next
            writer.Write("</tr></thead><tbody>")
            For Each item As GridItem In Controls
                item.CssClass = If(item.DisplayIndex Mod 2 = 0, "rgRow", "rgAltRow")
                For index As Integer = 0 To Columns.Count - 1
                    item.Cells(index).Visible = Columns(index).Visible
                Next
                item.RenderControl(writer)
            Next
            writer.Write("</tbody></table>")
            If AllowPaging Then
                writer.Write("<div class=""rgPager"">")
                If CurrentPageIndex > 0 Then writer.Write(PostBackLink("&lt;", "Page$" & (CurrentPageIndex - 1)))
                For index As Integer = 0 To pageCount - 1
                    writer.Write(" " & If(index = CurrentPageIndex, "<span class=""rgCurrentPage"">" & (index + 1) & "</span>", PostBackLink((index + 1).ToString(), "Page$" & index)))
                Next
                If CurrentPageIndex < pageCount - 1 Then writer.Write(" " & PostBackLink("&gt;", "Page$" & (CurrentPageIndex + 1)))
                writer.Write(" <span class=""rgInfoPart"">{0} items in {1} pages</span></div>", itemCount, pageCount)
            End If
        End Sub

    End Class

End Namespace
