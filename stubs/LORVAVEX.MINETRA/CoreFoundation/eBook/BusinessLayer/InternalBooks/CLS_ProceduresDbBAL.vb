' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL: the
' project's registered stored procedures, kept by list as rows of dbProceduresDb.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_ProceduresDbBAL
        Private Const TableName As String = "dbProceduresDb"
        Public Property ConnectionString As String = ""

        ''' <summary>The procedures registered under this list, in their order.</summary>
        Public Function GetEntityLists(listName As String) As List(Of CLS_ProceduresDbInfo)
            Ensure(TableName, GetType(CLS_ProceduresDbInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of CLS_ProceduresDbInfo)(TableName, "ListName = @p0 order by Id", ConnectionString, listName)
        End Function
    End Class
End Namespace
