' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceColonias (help book of the
' foreign-trade catalogue: Colonias).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceColonias
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceColonias"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Colonias"
    End Class
End Namespace
