' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_DepartamentoBAL: the
' accounting departments, the default book eDepartamento (key CveCtaContable, level NivelSum).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_DepartamentoBAL
        Public Const BookName As String = "eDepartamento"

        ''' <summary>Every document of the departments' book, Nothing while the book is missing.</summary>
        Public Shared Function GetSimpleHelpTable(connectionString As String) As DataTable
            Dim tbl = New CLS_Book(connectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return Nothing
            Return Table(String.Format("select * from {0} where NUM_DOC > 0", tbl), connectionString)
        End Function
    End Class
End Namespace
