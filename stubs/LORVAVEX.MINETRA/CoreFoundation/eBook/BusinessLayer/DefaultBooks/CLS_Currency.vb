' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency: the
' currencies of the default book eCurrency (Clave: the ISO 4217 code, Descripcion).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_Currency
        Public Const BookName As String = "eCurrency"
        Public Property ConnectionString As String = ""

        Private Shared ReadOnly Defaults As String(,) = {{"MXN", "Peso Mexicano"}, {"USD", "Dólar americano"}, {"EUR", "Euro"}}

        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return CatalogBook.BookStructure(BookName, "Divisas", assemblyName)
        End Function

        ''' <summary>Adds the default currencies the book lacks.</summary>
        Public Shared Sub VerifyData()
            CatalogBook.VerifyRows(BookName, Defaults, "")
        End Sub
    End Class
End Namespace
