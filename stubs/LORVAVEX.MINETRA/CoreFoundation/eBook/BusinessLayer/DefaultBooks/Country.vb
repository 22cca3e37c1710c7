' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country: the countries of
' the default book eCountry (Clave, Descripcion) and their help.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class Country
        Public Const BookName As String = "eCountry"
        Public Property ConnectionString As String = ""

        Private Shared ReadOnly Defaults As String(,) = {{"MEX", "México"}, {"USA", "Estados Unidos de América"}, {"CAN", "Canadá"}}

        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return CatalogBook.BookStructure(BookName, "Países", assemblyName)
        End Function

        ''' <summary>Adds the default countries the book lacks.</summary>
        Public Shared Sub VerifyCountryData()
            CatalogBook.VerifyRows(BookName, Defaults, "")
        End Sub

        ''' <summary>The id of the countries' help (made when missing); 0 while the book isn't created.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return CatalogBook.Help(BookName, "País", "")
        End Function
    End Class
End Namespace
