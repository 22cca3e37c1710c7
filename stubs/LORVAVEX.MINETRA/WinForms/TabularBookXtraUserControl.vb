' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.TabularBookXtraUserControl: the rows of one book
' (BookId) under a filter (PredefinedFilter) in an editable grid; Update writes them back to the book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms
    Public Class TabularBookXtraUserControl
        Inherits UserControl

        Public Event Lorvavex_AddNewRow(sender As Object, e As EventArgs)
        Public Event Lorvavex_NewRowCommited(sender As Object, e As EventArgs, dr As DataRow)

        Public Property Book As CLS_BookInfo
        Public Property BookDataset As CLS_BookDataset
        Public Property HeaderFields As List(Of CLS_Template_Fields)
        Public Property TemplateId As Integer
        Public ReadOnly HeaderViewPanelControl As New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill}
        Private WithEvents Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = True, .AllowUserToDeleteRows = True}
        Private m_BookId As Integer
        Private m_Filter As String
        Private Adding As Boolean

        Public Sub New()
            HeaderViewPanelControl.Controls.Add(Grid)
            Controls.Add(HeaderViewPanelControl)
        End Sub

        Public Property BookId As Integer
            Get
                Return m_BookId
            End Get
            Set(value As Integer)
                m_BookId = value
                LoadBook()
            End Set
        End Property

        Public Property PredefinedFilter As String
            Get
                Return m_Filter
            End Get
            Set(value As String)
                m_Filter = value
                LoadBook()
            End Set
        End Property

        Private Sub LoadBook()
            If m_BookId <= 0 Then Return
            Book = New CLS_Book().GetBook(m_BookId)
            If Book Is Nothing Then Return
            TemplateId = Book.TemplateId
            Dim tpl As New CLS_Template(Book.TemplateId)
            HeaderFields = tpl.Fields.Where(Function(f) f.SectionType <> "D"c).ToList()
            BookDataset = New CLS_BookDataset(Book.Name, m_Filter)
            Grid.DataSource = BookDataset.HeaderTable
            For Each c As DataGridViewColumn In Grid.Columns
                c.Visible = HeaderFields.Any(Function(f) f.FieldName.Equals(c.DataPropertyName, StringComparison.OrdinalIgnoreCase))
                Dim fld = HeaderFields.FirstOrDefault(Function(f) f.FieldName.Equals(c.DataPropertyName, StringComparison.OrdinalIgnoreCase))
                If fld IsNot Nothing AndAlso Not String.IsNullOrEmpty(fld.Description) Then c.HeaderText = fld.Description
            Next
        End Sub

        ''' <summary>Writes the grid's added, changed and deleted rows to the book.</summary>
        Public Shadows Function Update() As Integer
            If BookDataset Is Nothing Then Return 0
            Validate()
            BindingContext(BookDataset.HeaderTable).EndCurrentEdit()
            Return BookDataset.Update()
        End Function

        Private Sub Grid_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles Grid.UserAddedRow
            Adding = True
            RaiseEvent Lorvavex_AddNewRow(Me, EventArgs.Empty)
        End Sub

        Private Sub Grid_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.RowValidated
            If Not Adding Then Return
            Dim drv = TryCast(Grid.Rows(e.RowIndex).DataBoundItem, DataRowView)
            If drv Is Nothing Then Return
            Adding = False
            drv.EndEdit()
            RaiseEvent Lorvavex_NewRowCommited(Me, EventArgs.Empty, drv.Row)
        End Sub
    End Class
End Namespace
