' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceMunicipio (help book of the
' foreign-trade catalogue: Municipios).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceMunicipio
        Inherits HelpBook
        Protected Overrides ReadOnly Property BookName As String = "cceMunicipio"
        Protected Overrides ReadOnly Property Description As String = "Comercio Exterior: Municipios"
    End Class
End Namespace
