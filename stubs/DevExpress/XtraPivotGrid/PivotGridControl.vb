' Stand-in for DevExpress.XtraPivotGrid.PivotGridControl: cross-tabulates DataSource: one line per distinct row-area
' values, one column per distinct column-area values and data field, each cell the sum of that field over its records.
Imports System.ComponentModel

Namespace DevExpress.XtraPivotGrid
    Public Class PivotGridControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False, .ReadOnly = True,
            .SelectionMode = DataGridViewSelectionMode.CellSelect, .BackgroundColor = SystemColors.Window}
        Private _source As Object
        Private Cells_ As PivotCellEventArgs(,)
        Private _initializing As Boolean
        Public ReadOnly Property Fields As New PivotGridFieldCollection()
        Public ReadOnly Property Cells As PivotGridCells
        Public ReadOnly Property OptionsChartDataSource As Object = New OptionBag()
        Public ReadOnly Property OptionsSelection As Object = New OptionBag()
        Public ReadOnly Property OptionsPrint As Object = New OptionBag()
        Public ReadOnly Property OptionsCustomization As Object = New OptionBag()
        Public ReadOnly Property OptionsView As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public Event CustomDrawCell As EventHandler(Of PivotCustomDrawCellEventArgs)
        Public Event CustomCellDisplayText As EventHandler(Of PivotCellDisplayTextEventArgs)
        Public Event FocusedCellChanged As EventHandler
        Friend Event DataChanged As EventHandler

        Public Sub New()
            Size = New Size(400, 250)
            Cells = New PivotGridCells(Me)
            Controls.Add(Grid)
            AddHandler Grid.CurrentCellChanged, Sub() If Not _initializing Then RaiseEvent FocusedCellChanged(Me, EventArgs.Empty)
            AddHandler Grid.CellFormatting, AddressOf FormatCell
        End Sub

        Public Property DataSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                _source = value
                RefreshData()
            End Set
        End Property

        Friend Shared Function Field(record As Object, name As String) As Object
            Dim p = TypeDescriptor.GetProperties(record).Find(name, True)
            Return p?.GetValue(record)
        End Function

        Private Function Records() As List(Of Object)
            Dim s = _source
            If TypeOf s Is DataSet AndAlso CType(s, DataSet).Tables.Count > 0 Then s = CType(s, DataSet).Tables(0)
            If TypeOf s Is IListSource Then s = CType(s, IListSource).GetList()
            Return If(TryCast(s, IEnumerable), New Object() {}).Cast(Of Object).ToList()
        End Function

        Private Function AreaFields(area As PivotArea) As List(Of PivotGridField)
            Return Fields.Where(Function(f) f.Visible AndAlso f.Area = area).OrderBy(Function(f) f.AreaIndex).ToList()
        End Function

        Private Shared Function Key(record As Object, fields As List(Of PivotGridField)) As String
            Return String.Join(" | ", fields.Select(Function(f) If(Field(record, f.FieldName)?.ToString(), "")))
        End Function

        ''' <summary>The chart's series: each pivot line with its values per column.</summary>
        Friend ReadOnly Property Table As New List(Of Tuple(Of String, List(Of Tuple(Of String, Double))))

        Public Sub RefreshData()
            If _initializing Then Return
            Dim recs = Records()
            Dim rowF = AreaFields(PivotArea.RowArea), colF = AreaFields(PivotArea.ColumnArea), dataF = AreaFields(PivotArea.DataArea)
            ' Row and column values are joined into one text key and sorted as text, so "10" sorts
            ' before "9", with no nested headers and no totals; DevExpress sorts each field by its
            ' values and shows grand totals by default.
            Dim rowKeys = recs.Select(Function(r) Key(r, rowF)).Distinct().OrderBy(Function(k) k).ToList()
            Dim colKeys = recs.Select(Function(r) Key(r, colF)).Distinct().OrderBy(Function(k) k).ToList()
            Grid.Columns.Clear()
            Grid.Rows.Clear()
            Table.Clear()
            Grid.Columns.Add("Row", String.Join(" | ", rowF.Select(Function(f) f.Caption)))
            For Each ck In colKeys
                For Each df In dataF
                    Grid.Columns.Add("C" & Grid.Columns.Count, If(colF.Count = 0, df.Caption, ck & If(dataF.Count > 1, " - " & df.Caption, "")))
                Next
            Next
            ReDim Cells_(Math.Max(0, rowKeys.Count - 1), Math.Max(0, colKeys.Count * dataF.Count - 1))
            For r = 0 To rowKeys.Count - 1
                Dim values As New List(Of Object) From {rowKeys(r)}
                Dim series As New List(Of Tuple(Of String, Double))
                For c = 0 To colKeys.Count - 1
                    Dim rk = rowKeys(r), ck = colKeys(c)
                    Dim cellRecs = recs.Where(Function(x) Key(x, rowF) = rk AndAlso Key(x, colF) = ck).ToList()
                    For d = 0 To dataF.Count - 1
                        Dim df = dataF(d)
                        ' Every data field is summed here and non-numeric values are skipped;
                        ' DevExpress applies each field's SummaryType, whose default is Sum.
                        Dim sum = cellRecs.Select(Function(x) Field(x, df.FieldName)).Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso IsNumeric(v)).Sum(Function(v) CDec(v))
                        Cells_(r, c * dataF.Count + d) = New PivotCellEventArgs(df, sum, c * dataF.Count + d, r, cellRecs)
                        values.Add(sum)
                        series.Add(Tuple.Create(Grid.Columns(values.Count - 1).HeaderText, CDbl(sum)))
                    Next
                Next
                Grid.Rows.Add(values.ToArray())
                Table.Add(Tuple.Create(rowKeys(r), series))
            Next
            RaiseEvent DataChanged(Me, EventArgs.Empty)
        End Sub

        Private Function CellAt(row As Integer, col As Integer) As PivotCellEventArgs
            If Cells_ Is Nothing OrElse row < 0 OrElse col < 1 OrElse row > Cells_.GetUpperBound(0) OrElse col - 1 > Cells_.GetUpperBound(1) Then Return Nothing
            Return Cells_(row, col - 1)
        End Function

        Private Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            Dim draw As New PivotCustomDrawCellEventArgs(cell)
            RaiseEvent CustomDrawCell(Me, draw)
            ' Handled is never read here, so the cell is still drawn as usual with these colours;
            ' in DevExpress, setting Handled skips the default drawing.
            If draw.Appearance.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = draw.Appearance.ForeColor
            If draw.Appearance.BackColor <> Color.Empty Then e.CellStyle.BackColor = draw.Appearance.BackColor
            Dim t As New PivotCellDisplayTextEventArgs(cell, cell.DataField.CellFormat.GetDisplayText(cell.Value))
            RaiseEvent CustomCellDisplayText(Me, t)
            e.Value = t.DisplayText
            e.FormattingApplied = True
        End Sub

        Friend Function FocusedCell() As PivotCellEventArgs
            If Grid.CurrentCell Is Nothing Then Return New PivotCellEventArgs(Nothing, Nothing, -1, -1, New List(Of Object))
            Return If(CellAt(Grid.CurrentCell.RowIndex, Grid.CurrentCell.ColumnIndex), New PivotCellEventArgs(Nothing, Nothing, -1, -1, New List(Of Object)))
        End Function

        ''' <summary>
        ''' ExpandAll does nothing here because rows and columns are always shown flat; in
        ''' DevExpress it expands every collapsed field value.
        ''' </summary>
        Public Sub ExpandAll()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            RefreshData()
        End Sub
    End Class
End Namespace
