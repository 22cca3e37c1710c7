' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View: a view of a book, i.e. a
' template of its own (kept with the book's templates in dbCONF_DOC/dbDOC_CVE02) whose parent is the book's template.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_View
        Inherits CLS_Template
        ''' <summary>The views of book bookId (the templates whose parent is the book's template), every view when bookId is 0: their
        ''' key cve_doc and description desc_doc. Nothing when the book has no view.</summary>
        Public Shared Function GetSimpleHelpTable(Optional bookId As Integer = 0) As DataTable
            EnsureCatalog("")
            Dim t As DataTable
            If bookId > 0 Then
                Dim book = New CLS_Book("").GetBook(bookId)
                If book Is Nothing Then Return Nothing
                t = Table("select CVE_DOC as cve_doc, DESC_DOC as desc_doc from dbCONF_DOC where PLANTILLAPADRE = @p0 order by CVE_DOC", "", book.TemplateId)
            Else
                t = Table("select CVE_DOC as cve_doc, DESC_DOC as desc_doc from dbCONF_DOC where PLANTILLAPADRE > 0 order by CVE_DOC", "")
            End If
            Return If(t.Rows.Count = 0, Nothing, t)
        End Function
    End Class
End Namespace
