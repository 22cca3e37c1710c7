' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.Books: the names of the framework's default books.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook
    Public NotInheritable Class Books
        Public Const Departamento As String = "Departamento"
    End Class
End Namespace
