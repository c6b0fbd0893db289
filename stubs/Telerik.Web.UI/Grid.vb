' Stand-in for Telerik UI for ASP.NET AJAX (commercial; no registry serves it): RadGrid, its table view, columns,
' items and settings, with only the members that the page calls. The grid asks for its data with NeedDataSource,
' sorts and pages it itself, and renders a plain table: a header row of the visible columns (links that sort),
' the rows, and a pager. On postbacks the rows come back from view state; row commands bubble to ItemCommand.
Imports System.Data

Namespace Telerik.Web.UI

    Public Enum GridPagerMode
        Advanced
    End Enum

    Public Enum GridKnownFunction
        Contains
    End Enum

    Public Class GridPagerStyle
        ''' <summary>
        ''' Mode is ignored; the pager is always previous, numbered-page and next links, with none
        ''' of the page-size and go-to-page fields of RadGrid's Advanced mode.
        ''' </summary>
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridGroupingSettings
        ''' <summary>
        ''' Ignored, since this stub neither filters nor groups.
        ''' </summary>
        Public Property CaseSensitive As Boolean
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

    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelecting
        Public ReadOnly Property Resizing As New GridResizing
    End Class

    ''' <summary>
    ''' The stub renders no filter menu, so these settings are stored and unused.
    ''' </summary>
    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
    End Class

    Public MustInherit Class GridColumn
        Public Property UniqueName As String
        Public Property HeaderText As String = ""
        Public Property DataField As String
        Public Property SortExpression As String = ""
        Public Property DataType As Type
        Public Property AllowFiltering As Boolean = True
        Public Property Visible As Boolean = True
        Public ReadOnly Property HeaderStyle As New TableItemStyle
        Public ReadOnly Property ItemStyle As New TableItemStyle

        ''' <summary>Fills a row's cell: on a postback as well as when the row is bound.</summary>
        Friend MustOverride Sub InitializeCell(cell As TableCell, item As GridItem)
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        Public Property ItemTemplate As ITemplate

        Friend Overrides Sub InitializeCell(cell As TableCell, item As GridItem)
            ItemTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridDateTimeColumn
        Inherits GridColumn

        ''' <summary>
        ''' These filter settings are kept but unused, because the stub draws no filter row.
        ''' </summary>
        Public Property FilterControlWidth As Unit
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction

        Friend Overrides Sub InitializeCell(cell As TableCell, item As GridItem)
            AddHandler cell.DataBinding, Sub() cell.Text = HttpUtility.HtmlEncode(DataBinder.Eval(item.DataItem, DataField))
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)
    End Class

    ''' <summary>The sort of the rows, as DataView.Sort takes it ("Author DESC").</summary>
    Public Class GridSortExpressionCollection
        Friend SortString As String = ""

        Public Function GetSortString() As String
            Return SortString
        End Function

        Public Sub AddSortExpression(expression As String)
            SortString = If(SortString = "", expression, SortString & ", " & expression)
        End Sub
    End Class

    Public Class GridTableView
        Public Property DataKeyNames As String() = {}
        Public Property ClientDataKeyNames As String()
        ''' <summary>
        ''' Kept but ignored: no filter row is rendered and rows are never filtered, unlike RadGrid,
        ''' which adds a row of filter boxes under the header.
        ''' </summary>
        Public Property AllowFilteringByColumn As Boolean
        Public ReadOnly Property PagerStyle As New GridPagerStyle
        Public ReadOnly Property Columns As New GridColumnCollection
        Public ReadOnly Property SortExpressions As New GridSortExpressionCollection

        Public Function GetColumn(uniqueName As String) As GridColumn
            Return Columns.First(Function(column) column.UniqueName = uniqueName)
        End Function
    End Class

    ''' <summary>A row: the naming and binding container of its cells' templates.</summary>
    Public Class GridItem
        Inherits TableRow
        Implements IDataItemContainer

        Public Property DataItem As Object Implements IDataItemContainer.DataItem
        Public Property ItemIndex As Integer Implements IDataItemContainer.DataItemIndex, IDataItemContainer.DisplayIndex

        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            If TypeOf args Is CommandEventArgs Then RaiseBubbleEvent(Me, New GridCommandEventArgs(Me, source, CType(args, CommandEventArgs)))
            Return TypeOf args Is CommandEventArgs
        End Function
    End Class

    Public Class GridDataItem
        Inherits GridItem

        Friend Grid As RadGrid

        Public Function GetDataKeyValue(keyName As String) As Object
            Return CType(Grid.DataKeyValues(ItemIndex), Object())(Array.IndexOf(Grid.MasterTableView.DataKeyNames, keyName))
        End Function
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(item As GridItem, commandSource As Object, originalArgs As CommandEventArgs)
            MyBase.New(originalArgs)
            Me.Item = item
            Me.CommandSource = commandSource
        End Sub

        Public ReadOnly Property Item As GridItem
        Public ReadOnly Property CommandSource As Object
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub GridNeedDataSourceEventHandler(sender As Object, e As GridNeedDataSourceEventArgs)
    Public Delegate Sub GridCommandEventHandler(sender As Object, e As GridCommandEventArgs)

    Public Class RadGrid
        Inherits CompositeDataBoundControl
        Implements IPostBackEventHandler

        ''' <summary>Each row's values of DataKeyNames, kept in view state.</summary>
        Friend DataKeyValues As New ArrayList()
        Private _rowCount As Integer

        Public Property AllowPaging As Boolean
        Public Property AllowSorting As Boolean
        Public Property Skin As String
        ''' <summary>
        ''' Ignored: only the columns in MasterTableView.Columns are rendered, whereas RadGrid, when
        ''' this is true, builds columns from the data's fields.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean
        Public Property PageSize As Integer = 10
        Public Property CurrentPageIndex As Integer
        ''' <summary>
        ''' Ignored; no status bar is rendered, unlike RadGrid, which shows a loading status bar
        ''' under the grid.
        ''' </summary>
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean
        Public ReadOnly Property MasterTableView As New GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        ''' <summary>
        ''' Stored only; the stub writes no client script, so rows cannot be selected, hovered,
        ''' resized or reordered in the browser as RadGrid allows.
        ''' </summary>
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu

        Public Event NeedDataSource As GridNeedDataSourceEventHandler
        Public Event ItemCommand As GridCommandEventHandler

        ''' <summary>Asks for the data again and binds it before the page renders.</summary>
        Public Sub Rebind()
            RequiresDataBinding = True
        End Sub

        Protected Overrides Sub EnsureDataBound()
            If RequiresDataBinding Then
                RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
                DataBind()
            End If
        End Sub

        ''' <summary>Sorts the data, counts it and binds the current page.</summary>
        Protected Overrides Sub PerformDataBinding(data As IEnumerable)
            Dim view = TryCast(data, DataView)
            If view IsNot Nothing Then view.Sort = MasterTableView.SortExpressions.SortString
            Dim rows = If(data, {}).Cast(Of Object)().ToList()
            _rowCount = rows.Count
            If AllowPaging Then
                CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, (_rowCount - 1) \ PageSize))
                rows = rows.Skip(CurrentPageIndex * PageSize).Take(PageSize).ToList()
            End If
            DataKeyValues.Clear()
            For Each row In rows
                DataKeyValues.Add(MasterTableView.DataKeyNames.Select(Function(name) DataBinder.Eval(row, name)).ToArray())
            Next
            MyBase.PerformDataBinding(rows)
        End Sub

        Protected Overrides Function CreateChildControls(dataSource As IEnumerable, dataBinding As Boolean) As Integer
            Dim index = 0
            For Each dataItem In dataSource
                Dim item As New GridDataItem With {.Grid = Me, .DataItem = dataItem, .ItemIndex = index}
                For Each column In MasterTableView.Columns
                    Dim cell As New TableCell()
                    cell.ApplyStyle(column.ItemStyle)
                    column.InitializeCell(cell, item)
                    item.Cells.Add(cell)
                Next
                Controls.Add(item)
                If dataBinding Then item.DataBind()
                index += 1
            Next
            Return index
        End Function

        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            If TypeOf args Is GridCommandEventArgs Then RaiseEvent ItemCommand(Me, CType(args, GridCommandEventArgs))
            Return TypeOf args Is GridCommandEventArgs
        End Function

        ''' <summary>"Sort$Field" sorts by it, ascending first, then descending; "Page$n", "Page$Prev" and "Page$Next" page.</summary>
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim command = eventArgument.Split("$"c)
            If command(0) = "Sort" Then
                Dim sort = MasterTableView.SortExpressions
                ' Each click on a header toggles between ascending and descending, whereas RadGrid
                ' by default returns to unsorted on the third click.
                sort.SortString = If(sort.SortString = command(1), command(1) & " DESC", command(1))
            Else
                CurrentPageIndex = If(command(1) = "Prev", CurrentPageIndex - 1, If(command(1) = "Next", CurrentPageIndex + 1, CInt(command(1)) - 1))
            End If
            Rebind()
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Return New Object() {MyBase.SaveViewState(), PageSize, AllowPaging, CurrentPageIndex, MasterTableView.SortExpressions.SortString,
                                 MasterTableView.Columns.Select(Function(column) column.Visible).ToArray(), DataKeyValues, _rowCount}
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state = CType(savedState, Object())
            MyBase.LoadViewState(state(0))
            PageSize = state(1)
            AllowPaging = state(2)
            CurrentPageIndex = state(3)
            MasterTableView.SortExpressions.SortString = state(4)
            Dim visible = CType(state(5), Boolean())
            For index = 0 To visible.Length - 1
                MasterTableView.Columns(index).Visible = visible(index)
            Next
            DataKeyValues = state(6)
            _rowCount = state(7)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim columns = MasterTableView.Columns.Where(Function(column) column.Visible).ToList()
            writer.Write("<div id=""{0}"" class=""RadGrid RadGrid_{1}""><table class=""rgMasterTable""><thead><tr>", ClientID, Skin)
            For Each column In columns
                Dim header As New TableHeaderCell With {.Text = HttpUtility.HtmlEncode(column.HeaderText)}
                header.ApplyStyle(column.HeaderStyle)
                If AllowSorting AndAlso column.SortExpression <> "" Then header.Text = PostBackLink("Sort$" & column.SortExpression, header.Text)
                header.RenderControl(writer)
            Next
            writer.Write("</tr></thead><tbody>")
            For Each item As GridDataItem In Controls
                writer.Write("<tr>")
                For Each column In columns
                    item.Cells(MasterTableView.Columns.IndexOf(column)).RenderControl(writer)
                Next
                writer.Write("</tr>")
            Next
            If AllowPaging Then
                writer.Write("<tr class=""rgPager""><td colspan=""{0}"">{1} ", columns.Count, PostBackLink("Page$Prev", "&lt;"))
                For number = 1 To Math.Max(1, (_rowCount + PageSize - 1) \ PageSize)
                    writer.Write(If(number = CurrentPageIndex + 1, "<span class=""rgCurrentPage"">" & number & "</span> ", PostBackLink("Page$" & number, number) & " "))
                Next
                writer.Write("{0}</td></tr>", PostBackLink("Page$Next", "&gt;"))
            End If
            writer.Write("</tbody></table></div>")
        End Sub

        Private Function PostBackLink(argument As String, text As String) As String
            Return String.Format("<a href=""{0}"">{1}</a>", HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackClientHyperlink(Me, argument)), text)
        End Function
    End Class
End Namespace
