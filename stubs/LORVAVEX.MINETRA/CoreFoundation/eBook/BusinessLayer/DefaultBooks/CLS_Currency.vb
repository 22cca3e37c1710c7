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
        ''' <summary>The currencies as the lookups list them: NUM_DOC, Descripcion (shown) and Clave (stored), in that order; an
        ''' empty table while the book is missing.</summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim tbl = New CLS_Book("").GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return New DataTable(BookName)
            Return Table(String.Format("select NUM_DOC, Descripcion, Clave from {0} where NUM_DOC > 0 order by Clave", tbl), "")
        End Function
    End Class
End Namespace
