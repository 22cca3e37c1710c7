' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegratorSubset_Info (a subset shown by a capture wizard).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_IntegratorSubset_Info
        Public Property Id As Integer
        Public Property ConfigurationKey As String = ""
        Public Property SubsetKey As String = ""
        Public Property SubsetName As String = ""
    End Class
End Namespace
