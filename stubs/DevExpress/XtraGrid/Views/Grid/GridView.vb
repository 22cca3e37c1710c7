' Stand-in for DevExpress.XtraGrid.Views.Grid.GridView: the tabular view of a grid; raises RowStyle/RowCellStyle to
' colour rows, RowClick/RowCellClick on clicks, and shows the column totals in a footer line.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Grid
    Public Class GridView
        Inherits ColumnView

        Public Property GroupPanelText As String
        Public Property NewItemRowText As String
        Public Property HorzScrollVisibility As ScrollVisibility
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public Property PreviewFieldName As String

        Public Property GroupCount As Integer
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property DetailHeight As Integer = 350
        Public ReadOnly Property IsFindPanelVisible As Boolean

        ''' <summary>
        ''' Does nothing in this stub, unlike DevExpress, where it closes the find panel;
        ''' ShowFindPanel is empty too, and IsFindPanelVisible is never set, so it stays False.
        ''' </summary>
        Public Sub HideFindPanel()
        End Sub

        ''' <summary>Rows are not grouped here, so no row is a group row.</summary>
        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return False
        End Function

        ''' <summary>Rows are not grouped here: a group row handle is its data row handle.</summary>
        Public Function GetDataRowHandleByGroupRowHandle(rowHandle As Integer) As Integer
            Return rowHandle
        End Function

        ''' <summary>Writes the columns' field, visibility, order and width to an XML file.</summary>
        Public Sub SaveLayoutToXml(path As String)
            Dim x As New XElement("GridViewLayout", Columns.Select(Function(c) New XElement("Column", New XAttribute("FieldName", c.FieldName), New XAttribute("Visible", c.Visible),
                New XAttribute("VisibleIndex", c.VisibleIndex), New XAttribute("Width", c.Width))))
            x.Save(path)
        End Sub

        ''' <summary>Reads back a layout written by SaveLayoutToXml onto the columns of the same fields.</summary>
        Public Sub RestoreLayoutFromXml(path As String)
            For Each e In XElement.Load(path).Elements("Column")
                Dim c = Columns.ColumnByFieldName(CStr(e.Attribute("FieldName")))
                If c Is Nothing Then Continue For
                c.Width = CInt(e.Attribute("Width"))
                c.VisibleIndex = If(CBool(e.Attribute("Visible")), CInt(e.Attribute("VisibleIndex")), -1)
            Next
            GridControl?.Rebuild()
        End Sub
        Public Property CustomizationFormBounds As Rectangle
        Public Property ShowButtonMode As DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum
        Public ReadOnly Property OptionsEditForm As Object = New OptionBag()

        Public ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            End Get
        End Property

        ''' <summary>Shows an error text on the focused row's cell of the column.</summary>
        Public Sub SetColumnError(column As GridColumn, errorText As String)
            Dim h = FocusedRowHandle
            If Not IsValidRowHandle(h) Then Return
            For Each c As DataGridViewColumn In Grid.Columns
                If c.Tag Is column OrElse column Is Nothing Then Grid.Rows(h).Cells(c.Index).ErrorText = errorText
            Next
        End Sub
        Public ReadOnly Property GroupSummary As New GridSummaryItemCollection()
        Public ReadOnly Property SortInfo As New GridColumnSortInfoCollection()
        Public ReadOnly Property Images As Object
        Public Event RowStyle As EventHandler(Of RowStyleEventArgs)
        Public Event RowCellStyle As EventHandler(Of RowCellStyleEventArgs)
        Public Event RowCellClick As EventHandler(Of RowCellClickEventArgs)
        Public Event RowClick As EventHandler(Of RowClickEventArgs)
        Public Event CustomUnboundColumnData As EventHandler(Of CustomColumnDataEventArgs)

        Friend Overrides Sub BuildGridColumns(g As DataGridView)
            Dim first = Grid IsNot g
            MyBase.BuildGridColumns(g)
            If first Then AddHandler g.RowPrePaint, AddressOf OnRowPrePaint
        End Sub

        Private Sub OnRowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs)
            Dim a As New DevExpress.Utils.AppearanceObject()
            ' A fresh AppearanceObject is passed, and only the colours and font a handler sets are
            ' copied onto the row's DefaultCellStyle. A style set once therefore stays on the row
            ' until a handler sets another, whereas DevExpress applies RowStyle only to the paint
            ' it is raised for.
            RaiseEvent RowStyle(Me, New RowStyleEventArgs(e.RowIndex, a))
            Dim row = Grid.Rows(e.RowIndex)
            If a.BackColor <> Color.Empty Then row.DefaultCellStyle.BackColor = a.BackColor
            If a.ForeColor <> Color.Empty Then row.DefaultCellStyle.ForeColor = a.ForeColor
            If a.Font IsNot Nothing Then row.DefaultCellStyle.Font = a.Font
        End Sub

        Protected Overrides Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(sender, e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim col = ColumnOf(Grid.Columns(e.ColumnIndex))
            Dim a As New DevExpress.Utils.AppearanceObject()
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(e.RowIndex, col, GetRowCellValue(e.RowIndex, col), a))
            If a.BackColor <> Color.Empty Then e.CellStyle.BackColor = a.BackColor
            If a.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = a.ForeColor
            If a.Font IsNot Nothing Then e.CellStyle.Font = a.Font
        End Sub

        Protected Overrides Sub OnRowCellClick(rowHandle As Integer, column As GridColumn)
            If rowHandle < 0 Then Return
            Dim b = Control.MouseButtons
            ' Reports the left button, one click and a zero location whatever was pressed, while
            ' DevExpress fills these in from the actual mouse event.
            RaiseEvent RowClick(Me, New RowClickEventArgs(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), rowHandle))
            RaiseEvent RowCellClick(Me, New RowCellClickEventArgs(rowHandle, column, GetRowCellValue(rowHandle, column), 1, MouseButtons.Left))
        End Sub

        Friend Function GetUnboundValue(column As GridColumn, rowHandle As Integer) As Object
            Dim e As New CustomColumnDataEventArgs(column, GetDataSourceRowIndex(rowHandle), Nothing, True)
            RaiseEvent CustomUnboundColumnData(Me, e)
            Return e.Value
        End Function

        ''' <summary>Text of the column totals (the footer line).</summary>
        Friend Function GetFooterText() As String
            Dim parts As New List(Of String)
            For Each c In Columns
                For Each s In c.Summary
                    Dim field = If(s.FieldName = "", c.FieldName, s.FieldName)
                    Dim vals = Enumerable.Range(0, RowCount).Select(Function(h) GetRowCellValue(h, field))
                    Dim v = s.Compute(vals)
                    parts.Add(If(s.DisplayFormat = "", CStr(v), String.Format(s.DisplayFormat, v)))
                Next
            Next
            Return String.Join("   ", parts)
        End Function

        ''' <summary>
        ''' Empty in this stub; in DevExpress it expands every group row, and CollapseAllGroups
        ''' collapses them.
        ''' </summary>
        Public Sub ExpandAllGroups()
        End Sub

        Public Sub CollapseAllGroups()
        End Sub

        Public Sub BestFitColumns()
            Grid?.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        End Sub

        Public Sub ShowFindPanel()
        End Sub

    End Class
End Namespace
