' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL:
' the product categories of the default book eProductCategory (Clave, Descripcion).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductCategoryBAL
        Public Const BookName As String = "eProductCategory"
        Public Property ConnectionString As String = ""

        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return CatalogBook.BookStructure(BookName, "Categorías de productos", assemblyName)
        End Function

        ''' <summary>Adds the general category when the book lacks it.</summary>
        Public Sub VerifyDefaultCategories()
            CatalogBook.VerifyRows(BookName, {{"GENERAL", "General"}}, ConnectionString)
        End Sub
    End Class
End Namespace
