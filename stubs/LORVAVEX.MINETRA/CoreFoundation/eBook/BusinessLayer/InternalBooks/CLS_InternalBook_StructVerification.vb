' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_InternalBook_StructVerification:
' verifies the framework's own tables in the project's eBook database.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_InternalBook_StructVerification
        Public Property ProgressTable As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable
        Public Property ConnectionString As String = ""

        Public Sub ExecuteBookVerification()
            EnsureCatalog(ConnectionString)
        End Sub
    End Class
End Namespace
