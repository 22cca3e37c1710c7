' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BindingBAL: the tables a template
' field is bound to (its value comes from a field of another book).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_BindingBAL
        Public Property ConnectionString As String = ""

        ''' <summary>The binding table of a field bound to the field of this name of the book: the book's id (0 when there is no such
        ''' book), as the framework's default books give theirs.</summary>
        Public Function GetBindingTableId(bookName As String, fieldName As String, description As String) As Integer
            Return New CLS_Book(ConnectionString).GetId(bookName)
        End Function
    End Class
End Namespace
