' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.cceMoneda (help book of the
' foreign-trade catalogue: Monedas).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class cceMoneda
        Inherits BookDeAyudas.HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceMoneda"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Monedas"
    End Class
End Namespace
