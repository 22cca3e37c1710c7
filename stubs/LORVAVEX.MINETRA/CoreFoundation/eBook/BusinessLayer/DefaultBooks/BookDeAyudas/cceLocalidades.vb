' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceLocalidades (help book of the
' foreign-trade catalogue: Localidades).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceLocalidades
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceLocalidades"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Localidades"
    End Class
End Namespace
