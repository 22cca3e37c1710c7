' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier: the
' contacts (portal users) of the suppliers, documents of the default book eEndUserSupplier.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class EndUserSupplier
        Public Const BookName As String = "eEndUserSupplier"
        Public Property ConnectionString As String = ""

        ''' <summary>The first contact of the supplier (its ClientId is the supplier's NUM_DOC), Nothing when it has none.</summary>
        Public Function GetContactInfoByClaveSupplier(supplierId As Integer) As CLS_ContactUserInfo
            Return EntityBook.FindBy(BookName, New CLS_ContactUserInfo, ConnectionString).FirstOrDefault(Function(c) c.ClientId = supplierId)
        End Function

        ''' <summary>The structure of the default book eEndUserSupplier (one field per contact property).</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Usuarios de proveedores", assemblyName, GetType(CLS_ContactUserInfo), EntityBook.FieldsOf(GetType(CLS_ContactUserInfo)))
        End Function
    End Class
End Namespace
