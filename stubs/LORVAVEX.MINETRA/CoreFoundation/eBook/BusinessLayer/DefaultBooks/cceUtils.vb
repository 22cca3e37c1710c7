' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.cceUtils: what the
' foreign-trade complement's setup does to the books, here binding a book's field to a help.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class cceUtils
        ''' <summary>Gives the book's header field the help helpId; nothing when the book, the field or the help is missing.</summary>
        Public Sub VerifyHelpInField(bookName As String, fieldName As String, helpId As Integer)
            If helpId <= 0 Then Return
            CatalogBook.SetFieldHelp(bookName, fieldName, "", helpId)
        End Sub
    End Class
End Namespace
