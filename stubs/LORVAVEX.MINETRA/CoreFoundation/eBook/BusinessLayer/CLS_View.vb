' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View: a view of a book, i.e. a
' template of its own (kept with the book's templates in dbCONF_DOC/dbDOC_CVE02) whose parent is the book's template.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_View
        Inherits CLS_Template
    End Class
End Namespace
