' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CompaniaDAO: reads the
' company's document of the book eFact_CompanyInfo (the same one the business class CLS_CompaniaBAL reads).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
    Public Class CLS_CompaniaDAO
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The company (first document), Nothing when there is none.</summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Return New eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}.GetCompaniaInfo()
        End Function
    End Class
End Namespace
