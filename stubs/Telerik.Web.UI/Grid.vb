' Stand-in for Telerik UI for ASP.NET AJAX: the grid of this project's page, built again from its
' data source on every request, with full postbacks.
Namespace Telerik.Web.UI

    ''' <summary>
    ''' This stub has only Item and NestedView, and every data row is Item. Telerik's enum has more
    ''' values and marks every other data row AlternatingItem, so here GetItems(GridItemType.Item)
    ''' returns all data rows.
    ''' </summary>
    Public Enum GridItemType
        Item
        NestedView
    End Enum

    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer

        Public Property ItemIndex As Integer
        Public Property ItemType As GridItemType
        Public Property OwnerTableView As GridTableView
        Public Property DataItem As Object
    End Class

    Public Class GridDataItem
        Inherits GridItem

        Friend ReadOnly CellsByName As New Dictionary(Of String, TableCell)

        Default Public ReadOnly Property Item(uniqueName As String) As TableCell
            Get
                Return CellsByName(uniqueName)
            End Get
        End Property
    End Class

    Public Class GridNestedViewItem
        Inherits GridItem

        Public Property ParentItem As GridDataItem
    End Class

    Public Class GridSettings
        Inherits SettingsBase

        Public ReadOnly Property Selecting As New SettingsBase
        Public ReadOnly Property Resizing As New SettingsBase
        Public ReadOnly Property CollapseAnimation As New SettingsBase
    End Class

    Public Class GridTemplateColumn
        Inherits SettingsBase

        Public Property UniqueName As String
        Public Property HeaderText As String
        Public Property SortExpression As String = ""
        Public Property Visible As Boolean = True
        Public ReadOnly Property ItemStyle As New SettingsBase
        <TemplateContainer(GetType(GridItem))>
        Public Property ItemTemplate As ITemplate
    End Class

    Public Class GridRelationFields
        Inherits SettingsBase

        Public Property DetailKeyField As String
        Public Property MasterKeyField As String
    End Class

    Public Class GridNestedViewSettings
        Inherits SettingsBase

        Public Property DataSourceID As String = ""
        Public ReadOnly Property ParentTableRelation As New ArrayList
    End Class

    Public Class GridTableView
        Inherits SettingsBase

        Friend ReadOnly Items As New List(Of GridItem)

        Public Property DataKeyNames As String
        Public ReadOnly Property Columns As New ArrayList
        Public ReadOnly Property PagerStyle As New SettingsBase
        Public ReadOnly Property NestedViewSettings As New GridNestedViewSettings
        ''' <summary>A Hashtable of the DataKeyNames' values for each item of the page, by ItemIndex.</summary>
        Public ReadOnly Property DataKeyValues As New ArrayList
        <TemplateContainer(GetType(GridItem))>
        Public Property NestedViewTemplate As ITemplate

        Public Function GetItems(itemType As GridItemType) As GridItem()
            Return Items.Where(Function(item) item.ItemType = itemType).ToArray()
        End Function
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public Property Item As GridItem
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(command As CommandEventArgs)
            MyBase.New(command)
        End Sub
    End Class

    <ParseChildren(True)>
    Public Class RadGrid
        Inherits Table
        Implements INamingContainer

        Public Event NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)
        Public Event ItemCommand(source As Object, e As GridCommandEventArgs)

        Public ReadOnly Property MasterTableView As New GridTableView
        Public ReadOnly Property GroupingSettings As New GridSettings
        Public ReadOnly Property ClientSettings As New GridSettings
        Public ReadOnly Property FilterMenu As New GridSettings
        Public Property DataSource As Object
        Public Property AllowSorting As Boolean
        Public Property AllowPaging As Boolean
        Public Property PageSize As Integer = 10
        Public Property CurrentPageIndex As Integer
        Private sortExpression As String = ""
        ''' <summary>The data keys of the rows whose nested view is open, each between bars.</summary>
        Private expandedKeys As String = ""
        ''' <summary>The row whose nested view is being bound.</summary>
        Private nestedRow As DataRowView

        Protected Overrides Function SaveViewState() As Object
            Return New Object() {MyBase.SaveViewState(), AllowPaging, PageSize, CurrentPageIndex, sortExpression, expandedKeys}
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Object() = savedState
            MyBase.LoadViewState(state(0))
            AllowPaging = state(1)
            PageSize = state(2)
            CurrentPageIndex = state(3)
            sortExpression = state(4)
            expandedKeys = state(5)
        End Sub

        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            Dim source = TryCast(NamingContainer.FindControl(MasterTableView.NestedViewSettings.DataSourceID), SqlDataSource)
            If source IsNot Nothing Then AddHandler source.Selecting, AddressOf SetRelationParameters
        End Sub

        ''' <summary>Each relation's DetailKeyField parameter takes the nested row's MasterKeyField value as the nested view selects.</summary>
        Private Sub SetRelationParameters(sender As Object, e As SqlDataSourceSelectingEventArgs)
            For Each relation As GridRelationFields In MasterTableView.NestedViewSettings.ParentTableRelation
                e.Command.Parameters("@" & relation.DetailKeyField).Value = nestedRow(relation.MasterKeyField)
            Next
        End Sub

        Public Sub Rebind()
            Controls.Clear()
            ChildControlsCreated = False
        End Sub

        Protected Overrides Sub CreateChildControls()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            ' This stub only accepts a DataTable as DataSource, while Telerik's grid also binds
            ' other lists and data sets.
            Dim view = CType(DataSource, DataTable).DefaultView
            view.Sort = sortExpression
            MasterTableView.Items.Clear()
            MasterTableView.DataKeyValues.Clear()

            Dim header As New TableHeaderRow
            If MasterTableView.NestedViewTemplate IsNot Nothing Then header.Cells.Add(New TableHeaderCell)
            For Each column As GridTemplateColumn In MasterTableView.Columns
                Dim cell As New TableHeaderCell With {.Visible = column.Visible, .Text = column.HeaderText}
                If AllowSorting AndAlso column.SortExpression <> "" Then
                    cell.Controls.Add(New LinkButton With {.ID = "Sort" & column.UniqueName, .Text = column.HeaderText, .CommandName = "Sort", .CommandArgument = column.SortExpression})
                End If
                header.Cells.Add(cell)
            Next
            Rows.Add(header)

            Dim size = If(AllowPaging, PageSize, Math.Max(view.Count, 1))
            Dim pageCount = Math.Max(1, (view.Count + size - 1) \ size)
            CurrentPageIndex = Math.Min(CurrentPageIndex, pageCount - 1)
            For index = 0 To Math.Min(size, view.Count - CurrentPageIndex * size) - 1
                AddItem(view(CurrentPageIndex * size + index), index)
            Next
            If Not AllowPaging Then Return

            Dim pager As New TableCell With {.ColumnSpan = header.Cells.Count}
            For pageIndex = -1 To pageCount
                Dim target = If(pageIndex = -1, CurrentPageIndex - 1, If(pageIndex = pageCount, CurrentPageIndex + 1, pageIndex))
                pager.Controls.Add(New LinkButton With {.ID = "Page" & pageIndex + 1, .CommandName = "Page", .CommandArgument = CStr(target),
                    .Text = If(pageIndex = -1, "&lt;", If(pageIndex = pageCount, "&gt;", CStr(pageIndex + 1))) & " ",
                    .Enabled = target >= 0 AndAlso target < pageCount AndAlso target <> CurrentPageIndex})
            Next
            Rows.Add(New TableFooterRow)
            Rows(Rows.Count - 1).Cells.Add(pager)
        End Sub

        ''' <summary>Adds a row's item and, with a NestedViewTemplate, its nested view under it, open or closed.</summary>
        Private Sub AddItem(row As DataRowView, index As Integer)
            Dim item As New GridDataItem With {.ID = "Item" & index, .ItemIndex = index, .DataItem = row, .OwnerTableView = MasterTableView}
            Dim keys As New Hashtable
            For Each name In MasterTableView.DataKeyNames.Split(","c)
                keys(name) = row(name)
            Next
            MasterTableView.DataKeyValues.Add(keys)
            Dim template = MasterTableView.NestedViewTemplate
            item.CellsByName("ExpandColumn") = New TableCell
            If template IsNot Nothing Then item.Cells.Add(item("ExpandColumn"))
            For Each column As GridTemplateColumn In MasterTableView.Columns
                Dim cell As New TableCell With {.Visible = column.Visible}
                column.ItemTemplate.InstantiateIn(cell)
                item.CellsByName(column.UniqueName) = cell
                item.Cells.Add(cell)
            Next
            Rows.Add(item)
            item.DataBind()
            MasterTableView.Items.Add(item)
            RaiseEvent ItemDataBound(Me, New GridItemEventArgs With {.Item = item})
            If template Is Nothing Then Return

            Dim key = "|" & String.Join(",", keys.Values.Cast(Of Object)) & "|"
            Dim open = expandedKeys.Contains(key)
            item("ExpandColumn").Controls.Add(New LinkButton With {.ID = "Expand", .Text = If(open, "-", "+"), .CommandName = "ExpandCollapse", .CommandArgument = key})
            Dim nested As New GridNestedViewItem With {.ID = "NestedView" & index, .ItemIndex = index, .ItemType = GridItemType.NestedView,
                .DataItem = row, .OwnerTableView = MasterTableView, .ParentItem = item, .Visible = open}
            nested.Cells.Add(New TableCell With {.ColumnSpan = item.Cells.Count})
            template.InstantiateIn(nested.Cells(0))
            Rows.Add(nested)
            nestedRow = row
            nested.DataBind()
            MasterTableView.Items.Add(nested)
        End Sub

        ''' <summary>Sorting, paging and opening a nested view are the grid's own commands; the others reach ItemCommand.</summary>
        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            Dim command = TryCast(args, CommandEventArgs)
            If command Is Nothing Then Return False
            Dim argument = CStr(command.CommandArgument)
            Select Case command.CommandName
                Case "Sort"
                    ' A second click on the same column switches between ascending and descending
                    ' and never clears the sort. Telerik's default sorting also cycles back to
                    ' unsorted.
                    sortExpression = If(sortExpression = argument, argument & " DESC", argument)
                Case "Page"
                    CurrentPageIndex = CInt(argument)
                Case "ExpandCollapse"
                    expandedKeys = If(expandedKeys.Contains(argument), expandedKeys.Replace(argument, ""), expandedKeys & argument)
                ' Sort, Page and ExpandCollapse never reach ItemCommand in this stub. Telerik's
                ' RadGrid raises ItemCommand for those commands too.
                Case Else
                    RaiseEvent ItemCommand(Me, New GridCommandEventArgs(command))
                    Return True
            End Select
            Rebind()
            Return True
        End Function
    End Class

End Namespace
