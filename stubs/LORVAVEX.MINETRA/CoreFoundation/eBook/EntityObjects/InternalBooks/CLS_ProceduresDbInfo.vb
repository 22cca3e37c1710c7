' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo (a
' stored procedure of the project registered under a list, e.g. the internal validations "ValInterna"; the procedure is usp_ + Name).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_ProceduresDbInfo
        Public Property Id As Integer
        Public Property ListName As String = ""
        Public Property Name As String = ""
        Public Property Description As String = ""
    End Class
End Namespace
