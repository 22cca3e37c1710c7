' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDocDevueltoBAL (returned documents of the signature cycle).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_CicloDocDevueltoBAL
        Public Property ConnectionString As String = ""

        Public Sub VerifyDefaultTrigger()
            EnsureCatalog(ConnectionString)
        End Sub

        Public Sub DeleteFieldsIfExists()
            EnsureCatalog(ConnectionString)
        End Sub
    End Class
End Namespace
