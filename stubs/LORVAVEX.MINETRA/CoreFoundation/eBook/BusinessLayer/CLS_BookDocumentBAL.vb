' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDocumentBAL: the base of
' the business classes of a one-document book (a company's data, a configuration), which give the number of that document.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public MustInherit Class CLS_BookDocumentBAL
        ''' <summary>The number (NUM_DOC) of the book's document, 0 while there is none.</summary>
        Public MustOverride Function GetDocumentNumber() As Integer
    End Class
End Namespace
