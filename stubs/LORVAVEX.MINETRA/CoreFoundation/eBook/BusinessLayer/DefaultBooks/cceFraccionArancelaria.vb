' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.cceFraccionArancelaria (help book of the
' foreign-trade catalogue: Fracciones arancelarias).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class cceFraccionArancelaria
        Inherits BookDeAyudas.HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceFraccionArancelaria"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Fracciones arancelarias"
    End Class
End Namespace
