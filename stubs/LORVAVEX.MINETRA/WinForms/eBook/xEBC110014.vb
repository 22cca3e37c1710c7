' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.xEBC110014, the generic book editor: it shows a
' book's documents (or the one DocumentNumber), lets the user add, change and delete them, and saves them to the book's table.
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
        Friend WithEvents SaveButton As New ToolStripButton("Guardar")
        Friend WithEvents DeleteButton As New ToolStripButton("Borrar")
        Friend WithEvents HeaderGrid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = True}
        Friend WithEvents DetailGrid As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 150, .ReadOnly = True}
        Private Data As CLS_BookDataset
        Private Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

        Public Sub New()
            Text = "Libro"
            Tools.Items.AddRange(New ToolStripItem() {SaveButton, DeleteButton})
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
            HeaderGrid.AllowUserToAddRows = Not OnlyOneDocument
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
            If row Is Nothing OrElse Book Is Nothing OrElse IsDBNull(row("NUM_DOC")) OrElse row.Row.RowState = DataRowState.Added Then
                DetailGrid.DataSource = Nothing
                Return
            End If
            Dim doc As New CLS_Book_Document(Book, ConnectionString)
            doc.SetNumDocto(CInt(row("NUM_DOC")))
            DetailGrid.DataSource = doc.dtDet
        End Sub

        ''' <summary>Writes the changes to the book.</summary>
        Public Function Save() As Integer
            HeaderGrid.EndEdit()
            BindingContext(Data.HeaderTable).EndCurrentEdit()
            Dim n = Data.Update()
            LoadData()
            If objDocumentUI IsNot Nothing Then objDocumentUI.SetDocumentNumber(Data.HeaderTable)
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
