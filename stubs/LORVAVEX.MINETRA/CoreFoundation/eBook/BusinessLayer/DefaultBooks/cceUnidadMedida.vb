' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.cceUnidadMedida (help book of the
' foreign-trade catalogue: Unidades de medida aduana).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class cceUnidadMedida
        Inherits BookDeAyudas.HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceUnidadMedida"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Unidades de medida aduana"
    End Class
End Namespace
