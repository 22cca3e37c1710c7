' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceEstado (help book of the
' foreign-trade catalogue: Estados).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceEstado
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceEstado"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Estados"
    End Class
End Namespace
