' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_DatabaseConnection: the
' data access of the outside database connections; the same rows (dbDatabaseConnection) as the business class of that name.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
    Public Class CLS_DatabaseConnection
        Inherits eBOOK.BusinessLayer.InternalBooks.CLS_DatabaseConnection
    End Class
End Namespace
