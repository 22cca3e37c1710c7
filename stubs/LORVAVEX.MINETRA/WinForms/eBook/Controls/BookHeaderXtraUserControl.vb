' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.eBook.Controls.BookHeaderXtraUserControl: edits the header
' of one document of a book (BookId, BookDataset's first row) field by field, checks the mandatory fields and saves it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.eBook.Controls
    Public Class BookHeaderXtraUserControl
        Inherits UserControl

        Public Property Book As CLS_BookInfo
        Public Property BookBindingSource As BindingSource
        Public Property BookDataset As CLS_BookDataset
        Public Property ComplementaryTemplateControls As Object
        Public Property Fields As List(Of CLS_Template_Fields)
        Public Property frmNotes As Forms.xEBN180021
        Public Property objDocumentUI As CLS_DocumentUI
        Public Property Pages As Object
        Public Property PredefinedFilter As String = ""
        Public Property ProgramMessageStaticBarItem As DevExpress.XtraBars.BarStaticItem
        Public Property TemplateId As Integer
        Private m_BookId As Integer

        Public Property BookId As Integer
            Get
                Return m_BookId
            End Get
            Set(value As Integer)
                m_BookId = value
                Book = If(value > 0, New CLS_Book().GetBook(value), Nothing)
                TemplateId = If(Book Is Nothing, 0, Book.TemplateId)
            End Set
        End Property

        ''' <summary>Builds one editor per header field of the book's template over BookDataset.</summary>
        Public Sub LoadControls()
            Controls.Clear()
            Fields = New CLS_Template(TemplateId).Fields.Where(Function(f) f.SectionType <> "D"c).ToList()
            objDocumentUI = New CLS_DocumentUI(Me, Fields)
            If BookDataset IsNot Nothing Then
                BookBindingSource = New BindingSource With {.DataSource = BookDataset.HeaderTable}
                objDocumentUI.Attach(BookDataset.HeaderTable)
            End If
        End Sub

        ''' <summary>True when every mandatory field of the document has a value; otherwise names the first missing one.</summary>
        Public Function DataIsValid() As Boolean
            If BookDataset Is Nothing OrElse BookDataset.HeaderTable.Rows.Count = 0 Then Return False
            Validate()
            Dim r = BookDataset.HeaderTable.Rows(0)
            For Each f In Fields.Where(Function(x) x.isMandatory AndAlso r.Table.Columns.Contains(x.FieldName))
                If IsDBNull(r(f.FieldName)) OrElse r(f.FieldName).ToString().Trim() = "" Then
                    If ProgramMessageStaticBarItem IsNot Nothing Then ProgramMessageStaticBarItem.Caption = String.Format("El campo {0} es obligatorio.", If(f.Description <> "", f.Description, f.FieldName))
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>Writes the document to the book.</summary>
        Public Function Save() As Integer
            Validate()
            If BookBindingSource IsNot Nothing Then BookBindingSource.EndEdit()
            Return BookDataset.Update()
        End Function
    End Class
End Namespace
