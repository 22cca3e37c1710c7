' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EndUserEmployeeBAL: the
' portal users of the employees, documents of the default book eEndUserEmployee (kept like the clients' contacts).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_EndUserEmployeeBAL
        Public Const BookName As String = "eEndUserEmployee"
        Public Property ConnectionString As String = ""

        Public Function GetEndUserEmployeeBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Usuarios de empleados", assemblyName, GetType(CLS_ContactUserInfo), EntityBook.FieldsOf(GetType(CLS_ContactUserInfo)))
        End Function
    End Class
End Namespace
