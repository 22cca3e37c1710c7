' Stand-in for DevExpress.XtraVerticalGrid.VGridControl: a grid with one line per row (caption, then the value of each
' record of DataSource for the row's field, or the row's own Value); category rows head their child rows.
Imports DevExpress.XtraVerticalGrid.Rows

Namespace DevExpress.XtraVerticalGrid
    Public Class VGridControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>
        ''' Always read-only: the rows' AllowEdit, ReadOnly and RowEdit are not used, while
        ''' DevExpress edits cells in place with the row's editor.
        ''' </summary>
        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False, .ColumnHeadersVisible = False, .ReadOnly = True,
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells, .BackgroundColor = SystemColors.Window}
        Private _source As Object
        Public ReadOnly Property Rows As New VGridRows()
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property OptionsView As Object = New OptionBag()
        Public ReadOnly Property OptionsBehavior As Object = New OptionBag()
        Public Property RecordWidth As Integer = 100
        Public Property RowHeaderWidth As Integer = 100

        Public Sub New()
            Size = New Size(300, 200)
            Controls.Add(Grid)
            ' Only adding a top-level row refills the grid. Removing or replacing a row, or
            ' changing a row's child rows or properties, shows only after DataSource, BestFit or
            ' EndInit runs Fill again, while DevExpress updates at once.
            AddHandler Rows.Changed, Sub() Fill()
        End Sub

        Public Property DataSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                _source = value
                Fill()
            End Set
        End Property

        Private Function Records() As IList
            Dim s = _source
            ' Only the first table of a DataSet is shown, while DevExpress picks the table by
            ' DataMember, which this stub lacks.
            If TypeOf s Is DataSet AndAlso CType(s, DataSet).Tables.Count > 0 Then s = CType(s, DataSet).Tables(0)
            If TypeOf s Is System.ComponentModel.IListSource Then Return CType(s, System.ComponentModel.IListSource).GetList()
            Return If(TryCast(s, IList), New List(Of Object))
        End Function

        Private Sub Fill()
            Dim recs = Records()
            Dim count = Math.Max(1, recs.Count)
            Grid.Rows.Clear()
            Grid.Columns.Clear()
            Grid.Columns.Add("Caption", "")
            Grid.Columns(0).Width = RowHeaderWidth
            Grid.Columns(0).DefaultCellStyle.BackColor = SystemColors.Control
            For i = 1 To count
                Grid.Columns.Add("R" & i, "")
                Grid.Columns(i).Width = RecordWidth
                Grid.Columns(i).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Next
            Dim add As Action(Of BaseRow) = Sub(r)
                                                If Not r.Visible Then Return
                                                Dim cells As New List(Of Object) From {r.Properties.Caption}
                                                For i = 0 To count - 1
                                                    Dim v = r.Properties.Value
                                                    If r.Properties.FieldName <> "" AndAlso i < recs.Count Then
                                                        Dim p = System.ComponentModel.TypeDescriptor.GetProperties(recs(i)).Find(r.Properties.FieldName, True)
                                                        If p IsNot Nothing Then v = p.GetValue(recs(i))
                                                    End If
                                                    cells.Add(If(TypeOf r Is CategoryRow, "", r.Properties.Format.GetDisplayText(v)))
                                                Next
                                                Dim idx = Grid.Rows.Add(cells.ToArray())
                                                If TypeOf r Is CategoryRow Then Grid.Rows(idx).DefaultCellStyle.Font = New Font(Grid.Font, FontStyle.Bold)
                                                For Each c In r.ChildRows
                                                    add(c)
                                                Next
                                            End Sub
            For Each r In Rows
                add(r)
            Next
        End Sub

        Public Sub BestFit()
            Fill()
            Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Public Sub ShowPrintPreview()
            Dim lines = Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) If(c.Value?.ToString(), "")).ToArray()).ToList()
            Using f = DevExpress.XtraPrinting.PrintedPage.PreviewForm(DevExpress.XtraPrinting.TableExport.Pages(New String() {}, lines), Text)
                f.ShowDialog()
            End Using
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Fill()
        End Sub
    End Class
End Namespace
