' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.xEBC110014, the generic book editor: it shows a
' book's documents (or the one DocumentNumber), lets the user add, change and delete them (header fields typed or picked through
' their help, detail lines added, changed and deleted, a detail field's help on double click), and saves them to the book's tables.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class xEBC110014
        Inherits eBookGeneralRibbonForm

        Public Property BookId As Integer
        Public Property DocumentNumber As Integer
        Public Property OnlyOneDocument As Boolean
        Public Property TemplateId As Integer
        Public Property ShowGeneralInfoGroup As Boolean = True
        Public Property AllowEditLayout As Boolean
        Public Property ConnectionString As String = ""
        ''' <summary>Values given to new documents, by field name (upper case).</summary>
        Public ReadOnly Property ParameterValues As New Dictionary(Of String, Object)

        Friend WithEvents Tools As New ToolStrip With {.Dock = DockStyle.Top}
        Friend WithEvents NewButton As New ToolStripButton("Nuevo")
        Friend WithEvents SaveButton As New ToolStripButton("Guardar")
        Friend WithEvents DeleteButton As New ToolStripButton("Borrar")
        Friend WithEvents HeaderGrid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
        Friend WithEvents DetailGrid As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 150}
        ' The detail rows of each document opened in this session, kept until they are saved.
        Private ReadOnly Documents As New Dictionary(Of DataRow, CLS_Book_Document)
        Private DetailFields As List(Of CLS_Template_Fields)
        Private Calculating As Boolean
        Private Data As CLS_BookDataset
        Private Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

        Public Sub New()
            Text = "Libro"
            Tools.Items.AddRange(New ToolStripItem() {NewButton, SaveButton, DeleteButton})
            ClientPanel.Controls.Add(HeaderGrid)
            ClientPanel.Controls.Add(DetailGrid)
            ClientPanel.Controls.Add(Tools)
            Width = 900
            Height = 600
        End Sub

        Private Sub xEBC110014_Load(sender As Object, e As EventArgs) Handles Me.Load
            Book = New CLS_Book(ConnectionString).GetBook(BookId)
            If Book Is Nothing Then
                SetProgramMessage(String.Format("No existe el libro {0}.", BookId))
                HeaderGrid.Enabled = False
                Return
            End If
            Text = If(Book.Description <> "", Book.Description, Book.Name)
            LoadData()
            CreateControls()
            bStart = False
        End Sub

        ''' <summary>The header editor of the current document (one control per header field), over the grid.</summary>
        Public Property objDocumentUI As CLS_DocumentUI

        Public ReadOnly Property BookDataset As CLS_BookDataset
            Get
                Return Data
            End Get
        End Property

        ''' <summary>Builds the header editor over the book's header fields, bound to the grid's current document.</summary>
        Protected Overridable Sub CreateControls()
            Dim panel As New Panel With {.Dock = DockStyle.Top, .Height = 180, .AutoScroll = True}
            ClientPanel.Controls.Add(panel)
            objDocumentUI = New CLS_DocumentUI(panel, New CLS_Template(Book.TemplateId).Fields.Where(Function(f) f.SectionType <> "D"c).ToList())
            objDocumentUI.SetDocumentNumber(Data.HeaderTable)
            HeaderGrid_SelectionChanged(Nothing, EventArgs.Empty)
        End Sub

        Private Sub LoadData()
            Data = New CLS_BookDataset(Book.Name, If(OnlyOneDocument, "NUM_DOC = " & DocumentNumber, "NUM_DOC > 0"), Nothing, ConnectionString)
            Dim t = Data.HeaderTable
            If OnlyOneDocument AndAlso t.Rows.Count = 0 Then
                Dim r = t.NewRow()
                r("NUM_DOC") = DocumentNumber
                t.Rows.Add(r)
            End If
            AddHandler t.TableNewRow, AddressOf NewDocument
            HeaderGrid.AllowUserToAddRows = False
            HeaderGrid.DataSource = t
            Dim tpl As New CLS_Template(Book.TemplateId)
            For Each c As DataGridViewColumn In HeaderGrid.Columns
                If CLS_Book.Reserved(c.DataPropertyName) AndAlso Not c.DataPropertyName.Equals("NUM_DOC", StringComparison.OrdinalIgnoreCase) Then c.Visible = False
                If c.DataPropertyName.Equals("NUM_DOC", StringComparison.OrdinalIgnoreCase) Then c.ReadOnly = True
                Dim f = tpl.Fields.FirstOrDefault(Function(x) x.FieldName.Equals(c.DataPropertyName, StringComparison.OrdinalIgnoreCase))
                If f IsNot Nothing Then
                    c.HeaderText = f.Description
                    c.ReadOnly = f.Read_Only
                    c.Visible = Not f.Hide
                End If
            Next
            SetProgramMessage(String.Format("{0} documento(s)", t.Rows.Count))
        End Sub

        Private Sub NewDocument(sender As Object, e As DataTableNewRowEventArgs)
            For Each p In ParameterValues
                If e.Row.Table.Columns.Contains(p.Key) Then e.Row(p.Key) = p.Value
            Next
        End Sub

        Private Sub HeaderGrid_SelectionChanged(sender As Object, e As EventArgs) Handles HeaderGrid.SelectionChanged
            Dim row = TryCast(HeaderGrid.CurrentRow?.DataBoundItem, DataRowView)
            If objDocumentUI IsNot Nothing Then
                ShowDocument(If(row Is Nothing OrElse row.Row.RowState = DataRowState.Detached, If(OnlyOneDocument AndAlso Data.HeaderTable.Rows.Count > 0, Data.HeaderTable.Rows(0), Nothing), row.Row))
                Return
            End If
            If row Is Nothing OrElse Book Is Nothing OrElse IsDBNull(row("NUM_DOC")) OrElse row.Row.RowState = DataRowState.Added Then
                DetailGrid.DataSource = Nothing
                Return
            End If
            Dim doc As New CLS_Book_Document(Book, ConnectionString)
            doc.SetNumDocto(CInt(row("NUM_DOC")))
            DetailGrid.DataSource = doc.dtDet
        End Sub

        ''' <summary>The current document (header row): the header editors show it and the detail grid its lines.</summary>
        Private Sub ShowDocument(row As DataRow)
            If objDocumentUI IsNot Nothing AndAlso objDocumentUI.Row IsNot row Then objDocumentUI.Row = row
            If DetailFields Is Nothing AndAlso Book IsNot Nothing Then DetailFields = New CLS_Template(Book.TemplateId).Fields.Where(Function(f) f.SectionType = "D"c).ToList()
            DetailGrid.Visible = DetailFields IsNot Nothing AndAlso DetailFields.Count > 0
            If row Is Nothing OrElse Not DetailGrid.Visible OrElse Not TableExists(Book.DetailTableName, ConnectionString) Then DetailGrid.DataSource = Nothing : Return
            Dim doc As CLS_Book_Document = Nothing
            If Not Documents.TryGetValue(row, doc) Then
                doc = New CLS_Book_Document(Book, ConnectionString)
                doc.SetNumDocto(If(row.RowState = DataRowState.Added OrElse IsDBNull(row("NUM_DOC")), -1, CInt(row("NUM_DOC"))))
                Documents(row) = doc
                Dim lines = doc.dtDet
                AddHandler lines.ColumnChanged, Sub() Calculate(row, lines)
                AddHandler lines.RowChanged, Sub() Calculate(row, lines)
                AddHandler lines.RowDeleted, Sub() Calculate(row, lines)
            End If
            If DetailGrid.DataSource IsNot doc.dtDet Then BindDetail(doc.dtDet)
        End Sub

        ' The template's formulas: a detail field with one takes its value from the line's fields its letters name (Importe = B*C),
        ' and the header's TOT_<field> the sum of a totalizable detail field over the lines.
        Private Sub Calculate(header As DataRow, lines As DataTable)
            If Calculating Then Return
            Calculating = True
            Try
                Dim live = lines.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted).ToList()
                Dim formulas = DetailFields.Where(Function(f) f.Formula <> "" AndAlso lines.Columns.Contains(f.FieldName)).ToList()
                ' A line with nothing typed stays empty (it is none).
                For Each line In live.Where(Function(r) lines.Columns.Cast(Of DataColumn).Any(Function(c) Not CLS_Book.Reserved(c.ColumnName) AndAlso Not formulas.Any(Function(f) f.FieldName = c.ColumnName) AndAlso Convert.ToString(r(c)) <> ""))
                    For i = 1 To formulas.Count ' a formula may read another one's result
                        For Each f In formulas
                            Dim expr = System.Text.RegularExpressions.Regex.Replace(f.Formula, "[A-Z]+", Function(m) "(" & Number(line, DetailFields.FirstOrDefault(Function(x) x.Letter = m.Value)).ToString("0.##########", Globalization.CultureInfo.InvariantCulture) & ")")
                            Dim v = Convert.ToDouble(New DataTable().Compute(expr, ""))
                            If Not Equals(line(f.FieldName), v) Then line(f.FieldName) = v
                        Next
                    Next
                Next
                If header.RowState = DataRowState.Deleted OrElse header.RowState = DataRowState.Detached Then Return
                For Each f In DetailFields.Where(Function(x) x.isTotalizable AndAlso lines.Columns.Contains(x.FieldName) AndAlso header.Table.Columns.Contains("TOT_" & x.FieldName))
                    header("TOT_" & f.FieldName) = live.Sum(Function(r) Number(r, f))
                Next
                If objDocumentUI IsNot Nothing AndAlso objDocumentUI.Row Is header Then objDocumentUI.Row = header
            Finally
                Calculating = False
            End Try
        End Sub

        Private Shared Function Number(line As DataRow, f As CLS_Template_Fields) As Double
            If f Is Nothing OrElse Not line.Table.Columns.Contains(f.FieldName) OrElse IsDBNull(line(f.FieldName)) Then Return 0
            Dim v As Double
            Return If(Double.TryParse(Convert.ToString(line(f.FieldName)), v), v, 0)
        End Function

        ' The detail grid over a document's lines, showing the template's detail fields under their names.
        Private Sub BindDetail(lines As DataTable)
            DetailGrid.DataSource = Nothing
            DetailGrid.DataSource = lines
            For Each c As DataGridViewColumn In DetailGrid.Columns
                Dim f = DetailFields.FirstOrDefault(Function(x) x.FieldName.Equals(c.DataPropertyName, StringComparison.OrdinalIgnoreCase))
                c.Visible = f IsNot Nothing AndAlso Not f.Hide
                If f IsNot Nothing Then c.HeaderText = If(f.Description <> "", f.Description, f.FieldName) : c.ReadOnly = f.Read_Only
            Next
        End Sub

        ' A double click on a detail field with a help opens it; the row picked fills the line's bound fields.
        Private Sub DetailGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DetailGrid.CellDoubleClick
            Dim t = TryCast(DetailGrid.DataSource, DataTable)
            If t Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse DetailFields Is Nothing Then Return
            Dim f = DetailFields.FirstOrDefault(Function(x) x.FieldName.Equals(DetailGrid.Columns(e.ColumnIndex).DataPropertyName, StringComparison.OrdinalIgnoreCase))
            If f Is Nothing OrElse CLS_DocumentUI.HelpOf(f) Is Nothing Then Return
            ' On the grid's new line a new line is picked (into the empty one the grid may have just added); on a line, that line.
            Dim isNew = DetailGrid.Rows(e.RowIndex).IsNewRow
            Dim view = If(isNew, Nothing, TryCast(DetailGrid.Rows(e.RowIndex).DataBoundItem, DataRowView))
            DetailGrid.EndEdit()
            BindingContext(t).EndCurrentEdit()
            Dim last = t.Rows.Cast(Of DataRow).LastOrDefault(Function(r) r.RowState = DataRowState.Added)
            If isNew AndAlso last IsNot Nothing AndAlso t.Columns.Cast(Of DataColumn).All(Function(c) CLS_Book.Reserved(c.ColumnName) OrElse Convert.ToString(last(c)) = "") Then view = t.DefaultView.Cast(Of DataRowView).First(Function(v) v.Row Is last)
            Dim line = If(view Is Nothing OrElse view.Row.RowState = DataRowState.Detached, t.NewRow(), view.Row)
            If CLS_DocumentUI.PickFor(f, DetailFields, line) AndAlso line.RowState = DataRowState.Detached Then t.Rows.Add(line) : BindDetail(t)
        End Sub

        Private Sub NewButton_Click(sender As Object, e As EventArgs) Handles NewButton.Click
            If Data Is Nothing OrElse OnlyOneDocument Then Return
            Dim r = Data.HeaderTable.NewRow()
            Data.HeaderTable.Rows.Add(r)
            Dim shown = HeaderGrid.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(x) TryCast(x.DataBoundItem, DataRowView)?.Row Is r)
            If shown IsNot Nothing Then HeaderGrid.CurrentCell = shown.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
            ShowDocument(r)
        End Sub

        ''' <summary>Writes the changes to the book.</summary>
        Public Function Save() As Integer
            HeaderGrid.EndEdit()
            DetailGrid.EndEdit()
            BindingContext(Data.HeaderTable).EndCurrentEdit()
            If TypeOf DetailGrid.DataSource Is DataTable Then BindingContext(DetailGrid.DataSource).EndCurrentEdit()
            Dim current = If(objDocumentUI Is Nothing, Nothing, objDocumentUI.Row)
            Dim n = Data.Update()
            ' Each document's detail lines go with its header (new ones numbered after the last; a line left empty is none).
            For Each p In Documents.Where(Function(x) x.Key.RowState <> DataRowState.Detached AndAlso x.Value.dtDet.GetChanges() IsNot Nothing).ToList()
                Dim saved As New CLS_Book_Document(Book, ConnectionString)
                saved.SetNumDocto(CInt(p.Key("NUM_DOC")))
                Dim det = p.Value.dtDet
                For Each r In det.Rows.Cast(Of DataRow).Where(Function(x) x.RowState = DataRowState.Added AndAlso det.Columns.Cast(Of DataColumn).All(Function(c) CLS_Book.Reserved(c.ColumnName) OrElse Convert.ToString(x(c)) = "")).ToList()
                    det.Rows.Remove(r)
                Next
                Dim last = det.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(r("RENGLON"))).Select(Function(r) CInt(r("RENGLON"))).DefaultIfEmpty(0).Max()
                For Each r In det.Rows.Cast(Of DataRow).Where(Function(x) x.RowState = DataRowState.Added).ToList()
                    r("CVE_ENC") = p.Key("CVE_ENC") : r("NUM_DOC") = p.Key("NUM_DOC")
                    If IsDBNull(r("RENGLON")) Then last += 1 : r("RENGLON") = last
                Next
                saved.dtDet = det
                saved.Update()
            Next
            If OnlyOneDocument AndAlso current IsNot Nothing AndAlso current.RowState <> DataRowState.Detached Then DocumentNumber = CInt(current("NUM_DOC"))
            Documents.Clear()
            DetailGrid.DataSource = Nothing
            LoadData()
            If objDocumentUI IsNot Nothing Then objDocumentUI.SetDocumentNumber(Data.HeaderTable) : HeaderGrid_SelectionChanged(Nothing, EventArgs.Empty)
            SetProgramMessage(String.Format("{0} documento(s) guardado(s)", n))
            Return n
        End Function

        Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
            Try
                Save()
            Catch ex As Exception
                SetProgramMessage(ex.Message)
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
            Dim row = TryCast(HeaderGrid.CurrentRow?.DataBoundItem, DataRowView)
            If row IsNot Nothing Then row.Delete()
        End Sub
    End Class
End Namespace
