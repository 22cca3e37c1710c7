' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.ccePais (help book of the
' foreign-trade catalogue: Países).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class ccePais
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "ccePais"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Países"
    End Class
End Namespace
