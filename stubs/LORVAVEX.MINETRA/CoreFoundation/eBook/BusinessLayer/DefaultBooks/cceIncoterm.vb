' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.cceIncoterm (help book of the
' foreign-trade catalogue: Incoterms).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class cceIncoterm
        Inherits BookDeAyudas.HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceIncoterm"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Incoterms"
    End Class
End Namespace
