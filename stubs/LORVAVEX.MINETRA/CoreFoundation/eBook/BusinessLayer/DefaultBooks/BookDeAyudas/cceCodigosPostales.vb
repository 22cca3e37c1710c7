' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceCodigosPostales (help book of the
' foreign-trade catalogue: Códigos Postales).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceCodigosPostales
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceCodigosPostales"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Códigos Postales"
    End Class
End Namespace
