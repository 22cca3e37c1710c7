' Stand-in for DevExpress.XtraGrid.Views.Base.ColumnView: a view of rows and columns; row handles are the
' displayed row positions of the grid; values are read and written through the bound row objects.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraGrid.Views.Base
    Public Class ColumnView
        Inherits BaseView

        Private _grid As DataGridView
        Private _lastFocused As Integer = GridControl.InvalidRowHandle
        ' The row AddNewRow added: while it has the focus its handle is GridControl.NewItemRowHandle.
        Private _newItem As Object
        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property OptionsBehavior As Object = New OptionBag()
        Public ReadOnly Property OptionsView As Object = New OptionBag()
        Public ReadOnly Property OptionsSelection As Object = New OptionBag()
        Public ReadOnly Property OptionsCustomization As Object = New OptionBag()
        Public ReadOnly Property OptionsFilter As Object = New OptionBag()
        Public ReadOnly Property OptionsFind As Object = New OptionBag()
        Public ReadOnly Property OptionsPrint As Object = New OptionBag()
        Public ReadOnly Property OptionsMenu As Object = New OptionBag()
        Public ReadOnly Property OptionsNavigation As Object = New OptionBag()
        Public ReadOnly Property OptionsDetail As Object = New OptionBag()
        Private _filter As String

        ''' <summary>A filter over the rows; its [Field] = value form is also a DataView row filter.</summary>
        Public Property ActiveFilterString As String
            Get
                Return _filter
            End Get
            Set(value As String)
                _filter = value
                ' When the binding cannot filter, the string is kept but no rows are hidden, and
                ' only DataView row-filter syntax works here, while DevExpress applies its own
                ' criteria language to any source.
                If GridControl IsNot Nothing AndAlso GridControl.Binding.SupportsFiltering Then GridControl.Binding.Filter = If(String.IsNullOrEmpty(value), Nothing, value)
            End Set
        End Property
        Public Property FocusedColumn As GridColumn

        Public Event FocusedRowChanged As EventHandler(Of FocusedRowChangedEventArgs)
        Public Event CellValueChanged As EventHandler(Of CellValueChangedEventArgs)
        Public Event CustomColumnDisplayText As EventHandler(Of CustomColumnDisplayTextEventArgs)
        Public Event ValidatingEditor As EventHandler(Of DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs)
        Public Event SelectionChanged As EventHandler(Of DevExpress.Data.SelectionChangedEventArgs)
        Public Event DoubleClick As EventHandler
        Public Event Click As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event ShowingEditor As CancelEventHandler
        Public Event ShownEditor As EventHandler
        Public Event DataSourceChanged As EventHandler
        Public Event RowCountChanged As EventHandler
        Private _rowCount As Integer = -1

        ''' <summary>Called by the grid when its data source or its rows change.</summary>
        Friend Sub OnDataChanged(sourceChanged As Boolean)
            If sourceChanged Then RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            If RowCount <> _rowCount Then _rowCount = RowCount : RaiseEvent RowCountChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' In this stub the last editor opened stays here after editing ends, whereas DevExpress
        ''' returns Nothing once no cell editor is open.
        ''' </summary>
        Public ReadOnly Property ActiveEditor As DevExpress.XtraEditors.BaseEdit

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Friend ReadOnly Property Grid As DataGridView
            Get
                Return If(GridControl?.Grid, _grid)
            End Get
        End Property

        ''' <summary>Reads a setting held in one of the Options* bags (Nothing when never set).</summary>
        Friend Shared Function Opt(bag As Object, name As String) As Object
            Return CType(bag, OptionBag).Value(name)
        End Function

        Friend Overridable Sub BuildGridColumns(g As DataGridView)
            If _grid IsNot g Then
                _grid = g
                AddHandler g.CurrentCellChanged, AddressOf OnCurrentCellChanged
                AddHandler g.SelectionChanged, Sub() RaiseEvent SelectionChanged(Me, New DevExpress.Data.SelectionChangedEventArgs())
                AddHandler g.CellDoubleClick, Sub() RaiseEvent DoubleClick(Me, EventArgs.Empty)
                AddHandler g.CellClick, Sub(s, e) OnCellClick(e)
                AddHandler g.CellValueChanged, Sub(s, e) If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then RaiseCellValueChanged(e.RowIndex, ColumnOf(g.Columns(e.ColumnIndex)), g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                AddHandler g.CellValidating, AddressOf OnCellValidating
                AddHandler g.CellFormatting, AddressOf OnCellFormatting
                AddHandler g.KeyDown, Sub(s, e) RaiseEvent KeyDown(Me, e)
                ' ActiveEditor is always a TextEdit in this stub, whatever the column's ColumnEdit
                ' is, while DevExpress opens the column's own editor type, such as a CheckEdit.
                AddHandler g.CellBeginEdit, Sub(s, e)
                                                Dim c As New CancelEventArgs()
                                                RaiseEvent ShowingEditor(Me, c)
                                                e.Cancel = c.Cancel
                                                If c.Cancel Then Return
                                                ' The cell's editor: a handler may make it read-only.
                                                _ActiveEditor = New DevExpress.XtraEditors.TextEdit()
                                                _ActiveEditor.EditValue = g.CurrentCell?.Value
                                                RaiseEvent ShownEditor(Me, EventArgs.Empty)
                                                e.Cancel = _ActiveEditor.Properties.ReadOnly
                                            End Sub
                AddHandler g.CurrentCellDirtyStateChanged, Sub() If TypeOf g.CurrentCell Is DataGridViewCheckBoxCell Then g.CommitEdit(DataGridViewDataErrorContexts.Commit)
                AddHandler g.DataError, Sub(s, e) e.ThrowException = False
            End If
            g.Columns.Clear()
            If Columns.Count = 0 AndAlso GridControl IsNot Nothing Then PopulateColumns()
            ' Of the Options* bags only Editable, ReadOnly, MultiSelect and ShowColumnHeaders are
            ' read here, so other settings are stored but change nothing, unlike DevExpress, which
            ' honours them.
            Dim editable = Not Object.Equals(Opt(OptionsBehavior, "Editable"), False) AndAlso Not Object.Equals(Opt(OptionsBehavior, "ReadOnly"), True)
            g.ReadOnly = Not editable
            g.MultiSelect = Object.Equals(Opt(OptionsSelection, "MultiSelect"), True)
            g.ColumnHeadersVisible = Not Object.Equals(Opt(OptionsView, "ShowColumnHeaders"), False)
            For Each c In Columns.Where(Function(x) x.Visible).OrderBy(Function(x) x.VisibleIndex)
                g.Columns.Add(c.CreateGridColumn())
            Next
            ' Sorting reaches the rows only when the binding supports sorting, and unbound columns
            ' are never sorted here, whereas DevExpress sorts any source, unbound columns
            ' included.
            Dim sorted = Columns.Where(Function(c) c.SortOrder <> DevExpress.Data.ColumnSortOrder.None AndAlso Not c.IsUnbound).ToList()
            If sorted.Count > 0 AndAlso GridControl.Binding.SupportsSorting Then
                GridControl.Binding.Sort = String.Join(", ", sorted.Select(Function(c) c.FieldName & If(c.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", " ASC")))
            End If
        End Sub

        Private Sub OnCellClick(e As DataGridViewCellEventArgs)
            RaiseEvent Click(Me, EventArgs.Empty)
            Dim col = If(e.ColumnIndex >= 0, ColumnOf(Grid.Columns(e.ColumnIndex)), Nothing)
            If e.RowIndex >= 0 Then col?.ColumnEdit?.RaiseClick(Grid)
            ' A cell whose editor shows only its button (HideTextEditor) is that button.
            Dim be = TryCast(col?.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            If e.RowIndex >= 0 AndAlso be IsNot Nothing AndAlso be.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor AndAlso be.Buttons.Count > 0 Then be.RaiseButtonClick(Grid, New DevExpress.XtraEditors.Controls.ButtonPressedEventArgs(be.Buttons(0)))
            OnRowCellClick(e.RowIndex, col)
        End Sub

        Protected Overridable Sub OnRowCellClick(rowHandle As Integer, column As GridColumn)
        End Sub

        Private Sub OnCurrentCellChanged(sender As Object, e As EventArgs)
            If _newItem IsNot Nothing AndAlso Grid.CurrentRow?.DataBoundItem IsNot _newItem Then _newItem = Nothing
            Dim now = FocusedRowHandle
            FocusedColumn = If(Grid.CurrentCell Is Nothing, Nothing, ColumnOf(Grid.Columns(Grid.CurrentCell.ColumnIndex)))
            If now = _lastFocused Then Return
            Dim prev = _lastFocused
            _lastFocused = now
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, now))
        End Sub

        Private Sub OnCellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
            If Not Grid.IsCurrentCellInEditMode Then Return
            Dim a As New DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs(e.FormattedValue)
            RaiseEvent ValidatingEditor(Me, a)
            If Not a.Valid Then
                e.Cancel = True
                Grid.Rows(e.RowIndex).ErrorText = a.ErrorText
            Else
                Grid.Rows(e.RowIndex).ErrorText = ""
            End If
        End Sub

        Protected Overridable Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim col = ColumnOf(Grid.Columns(e.ColumnIndex))
            If col Is Nothing Then Return
            If col.IsUnbound Then e.Value = col.UnboundValue(e.RowIndex) : e.FormattingApplied = False
            ' CustomColumnDisplayText is raised only for text box columns in this stub, whereas
            ' DevExpress raises it for every column.
            If TypeOf Grid.Columns(e.ColumnIndex) Is DataGridViewTextBoxColumn Then
                Dim a As New CustomColumnDisplayTextEventArgs(col, e.Value, col.DisplayFormat.GetDisplayText(e.Value), e.RowIndex)
                RaiseEvent CustomColumnDisplayText(Me, a)
                e.Value = a.DisplayText
                e.FormattingApplied = True
            End If
        End Sub

        Friend Function ColumnOf(c As DataGridViewColumn) As GridColumn
            Return TryCast(c.Tag, GridColumn)
        End Function

        Friend Sub RaiseCellValueChanged(rowHandle As Integer, column As GridColumn, value As Object)
            ' As in the real grid, the sender is a check editor holding the cell's new state.
            Dim checkItem = TryCast(column?.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
            If checkItem IsNot Nothing Then
                Dim editor As New DevExpress.XtraEditors.CheckEdit()
                editor.Properties.ValueChecked = checkItem.ValueChecked
                editor.Properties.ValueUnchecked = checkItem.ValueUnchecked
                editor.EditValue = value
                checkItem.RaiseCheckedChanged(editor)
            End If
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, column, value))
        End Sub

        Public Sub PopulateColumns()
            Columns.Clear()
            Dim props As PropertyDescriptorCollection = Nothing
            If GridControl IsNot Nothing Then props = GridControl.Binding.GetItemProperties(Nothing)
            If props Is Nothing Then Return
            Dim i = 0
            For Each p As PropertyDescriptor In props
                Columns.Add(New GridColumn With {.FieldName = p.Name, .Caption = p.DisplayName, .Visible = True, .VisibleIndex = i})
                i += 1
            Next
        End Sub

        ''' <summary>
        ''' The dataSource argument is ignored in this stub and columns come from the grid's own
        ''' binding, whereas DevExpress builds them from the given source.
        ''' </summary>
        Public Sub PopulateColumns(dataSource As Object)
            PopulateColumns()
        End Sub

        ' ---- rows ----
        Public ReadOnly Property RowCount As Integer
            Get
                Return If(Grid Is Nothing, 0, Grid.Rows.Count)
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                ' Equal to RowCount in this stub, which has no group rows; in DevExpress RowCount
                ' also counts group rows and DataRowCount does not.
                Return RowCount
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < RowCount
        End Function

        Public Property FocusedRowHandle As Integer
            Get
                If Grid Is Nothing OrElse Grid.CurrentCell Is Nothing Then Return GridControl.InvalidRowHandle
                If _newItem IsNot Nothing AndAlso Grid.CurrentRow.DataBoundItem Is _newItem Then Return GridControl.NewItemRowHandle
                Return Grid.CurrentCell.RowIndex
            End Get
            Set(value As Integer)
                If Not IsValidRowHandle(value) Then Return
                Dim col = If(Grid.CurrentCell?.ColumnIndex, Grid.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Visible)?.Index)
                If col.HasValue Then Grid.CurrentCell = Grid.Rows(value).Cells(col.Value)
            End Set
        End Property

        Public Function GetRow(rowHandle As Integer) As Object
            If rowHandle = GridControl.NewItemRowHandle Then Return _newItem
            If Not IsValidRowHandle(rowHandle) Then Return Nothing
            Return Grid.Rows(rowHandle).DataBoundItem
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Return TryCast(GetRow(rowHandle), DataRowView)?.Row
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(FocusedRowHandle)
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(FocusedRowHandle)
        End Function

        Public Function GetFocusedDataSourceRowIndex() As Integer
            Return GetDataSourceRowIndex(FocusedRowHandle)
        End Function

        ''' <summary>The rows' list: a table bound to the grid is seen through its view (a DataView), as DevExpress hands it.</summary>
        Public ReadOnly Property DataSource As Object
            Get
                If TypeOf GridControl?.DataSource Is IListSource Then Return GridControl.Binding.List
                Return GridControl?.DataSource
            End Get
        End Property

        ''' <summary>True when the focused row is the last row shown.</summary>
        Public ReadOnly Property IsLastVisibleRow As Boolean
            Get
                Return RowCount > 0 AndAlso FocusedRowHandle = RowCount - 1
            End Get
        End Property

        Public Sub MoveBy(delta As Integer)
            FocusedRowHandle = Math.Max(0, Math.Min(RowCount - 1, FocusedRowHandle + delta))
        End Sub

        ''' <summary>
        ''' BeginSort does nothing here and EndSort only rebuilds the grid, whereas DevExpress
        ''' defers re-sorting until EndSort is called.
        ''' </summary>
        Public Sub BeginSort()
        End Sub

        Public Sub EndSort()
            GridControl?.Rebuild()
        End Sub

        Public Function GetDataSourceRowIndex(rowHandle As Integer) As Integer
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return -1
            Return GridControl.Binding.List.IndexOf(item)
        End Function

        Public Function GetRowHandle(dataSourceIndex As Integer) As Integer
            If GridControl Is Nothing OrElse dataSourceIndex < 0 OrElse dataSourceIndex >= GridControl.Binding.List.Count Then Return GridControl.InvalidRowHandle
            Dim item = GridControl.Binding.List(dataSourceIndex)
            For Each r As DataGridViewRow In Grid.Rows
                If r.DataBoundItem Is item Then Return r.Index
            Next
            Return GridControl.InvalidRowHandle
        End Function

        Private Function FieldOf(column As Object) As String
            If TypeOf column Is GridColumn Then Return CType(column, GridColumn).FieldName
            Return CStr(column)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As Object) As Object
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return Nothing
            Dim field = FieldOf(column)
            Dim p = TypeDescriptor.GetProperties(item).Find(field, True)
            If p IsNot Nothing Then Return p.GetValue(item)
            Dim c = Columns.ColumnByFieldName(field)
            If c IsNot Nothing AndAlso c.IsUnbound Then Return c.UnboundValue(rowHandle)
            Return Nothing
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As Object) As String
            Dim v = GetRowCellValue(rowHandle, column)
            Dim c = If(TryCast(column, GridColumn), Columns.ColumnByFieldName(CStr(column)))
            Return If(c Is Nothing, If(v Is Nothing, "", v.ToString()), c.DisplayFormat.GetDisplayText(v))
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, column As Object, value As Object)
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return
            Dim field = FieldOf(column)
            Dim p = TypeDescriptor.GetProperties(item).Find(field, True)
            If p Is Nothing Then Return
            If value Is Nothing AndAlso TypeOf item Is DataRowView Then value = DBNull.Value
            p.SetValue(item, value)
            Grid.InvalidateRow(rowHandle)
            RaiseCellValueChanged(rowHandle, If(TryCast(column, GridColumn), Columns.ColumnByFieldName(field)), value)
        End Sub

        Public Function GetFocusedRowCellValue(column As Object) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        Public Function GetFocusedRowCellDisplayText(column As Object) As String
            Return GetRowCellDisplayText(FocusedRowHandle, column)
        End Function

        Public Sub SetFocusedRowCellValue(column As Object, value As Object)
            SetRowCellValue(FocusedRowHandle, column, value)
        End Sub

        Public Property FocusedValue As Object
            Get
                If Grid?.CurrentCell Is Nothing Then Return Nothing
                Return Grid.CurrentCell.Value
            End Get
            Set(value As Object)
                If FocusedColumn IsNot Nothing Then SetFocusedRowCellValue(FocusedColumn, value)
            End Set
        End Property

        Public Function GetSelectedRows() As Integer()
            If Grid Is Nothing Then Return New Integer() {}
            Dim rows = Grid.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
            If rows.Length = 0 AndAlso IsValidRowHandle(FocusedRowHandle) Then rows = {FocusedRowHandle}
            Return rows
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Sub SelectRow(rowHandle As Integer)
            If IsValidRowHandle(rowHandle) Then Grid.Rows(rowHandle).Selected = True
        End Sub

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return IsValidRowHandle(rowHandle) AndAlso Grid.Rows(rowHandle).Selected
        End Function

        Public Sub SelectAll()
            Grid?.SelectAll()
        End Sub

        Public Sub ClearSelection()
            Grid?.ClearSelection()
        End Sub

        Public Sub DeleteRow(rowHandle As Integer)
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return
            GridControl.Binding.Remove(item)
        End Sub

        Public Sub DeleteSelectedRows()
            For Each item In GetSelectedRows().Select(Function(h) GetRow(h)).ToList()
                GridControl.Binding.Remove(item)
            Next
        End Sub

        Public Sub AddNewRow()
            Dim item = GridControl.Binding.AddNew()
            FocusedRowHandle = RowCount - 1
            _newItem = item
        End Sub

        Public Sub MoveFirst()
            FocusedRowHandle = 0
        End Sub

        Public Sub MoveLast()
            FocusedRowHandle = RowCount - 1
        End Sub

        Public Sub MoveNext()
            FocusedRowHandle = FocusedRowHandle + 1
        End Sub

        Public Sub MovePrev()
            FocusedRowHandle = FocusedRowHandle - 1
        End Sub

        Public Sub RefreshData()
            Grid?.Refresh()
        End Sub

        Public Function PostEditor() As Boolean
            Return Grid Is Nothing OrElse Grid.EndEdit()
        End Function

        Public Sub ShowEditor()
            Grid?.BeginEdit(True)
        End Sub

        ''' <summary>
        ''' Always returns True in this stub, whatever PostEditor returns, whereas DevExpress
        ''' returns False when the row cannot be saved.
        ''' </summary>
        Public Function UpdateCurrentRow() As Boolean
            PostEditor()
            GridControl?.Binding.EndEdit()
            Return True
        End Function

        ' ---- export: the visible columns and rows as shown ----
        Friend Function Table() As (Header As String(), Rows As List(Of String()))
            Dim cols = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            Dim rows As New List(Of String())
            For h = 0 To RowCount - 1
                Dim rh = h
                rows.Add(cols.Select(Function(c) GetRowCellDisplayText(rh, c)).ToArray())
            Next
            Return (cols.Select(Function(c) If(String.IsNullOrEmpty(c.Caption), c.FieldName, c.Caption)).ToArray(), rows)
        End Function

        Public Overrides Sub ExportToXls(path As String)
            Dim t = Table() : TableExport.Xls(t.Header, t.Rows, path)
        End Sub

        Public Overrides Sub ExportToXlsx(path As String)
            Dim t = Table() : TableExport.Xlsx(t.Header, t.Rows, path)
        End Sub

        Public Overrides Sub ExportToCsv(path As String)
            Dim t = Table() : TableExport.Csv(t.Header, t.Rows, path, ",")
        End Sub

        Public Overrides Sub ExportToText(path As String)
            Dim t = Table() : TableExport.Csv(t.Header, t.Rows, path, vbTab)
        End Sub

        Public Overrides Sub ExportToHtml(path As String)
            Dim t = Table() : TableExport.Html(t.Header, t.Rows, path)
        End Sub

        Public Overrides Sub ExportToPdf(path As String)
            Dim t = Table() : PdfWriter.Write(TableExport.Pages(t.Header, t.Rows), path)
        End Sub

        Public Overrides Sub ShowPrintPreview()
            Dim t = Table()
            Using f = PrintedPage.PreviewForm(TableExport.Pages(t.Header, t.Rows), ViewCaption)
                f.ShowDialog()
            End Using
        End Sub
    End Class
End Namespace
