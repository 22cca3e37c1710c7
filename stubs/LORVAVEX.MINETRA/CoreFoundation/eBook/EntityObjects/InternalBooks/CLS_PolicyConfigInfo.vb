' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo (a
' journal-entry capture configuration of the accounting books, e.g. PolizaCxC).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_PolicyConfigInfo
        Public Property Id As Integer
        Public Property Clave As String = ""
        Public Property Descripcion As String = ""
        Public Property BookName As String = ""
    End Class
End Namespace
