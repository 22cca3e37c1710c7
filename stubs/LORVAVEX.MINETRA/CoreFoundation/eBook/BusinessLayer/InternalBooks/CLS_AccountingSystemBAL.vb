' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL
' (the configured accounting systems, table dbACCOUNTING_SYSTEM).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_AccountingSystemBAL
        Private Const TableName As String = "dbACCOUNTING_SYSTEM"
        Public Property ConnectionString As String = ""

        ''' <summary>The accounting system of this code; Nothing when it isn't configured.</summary>
        Public Function GetEntityObjects(code As String) As CLS_AccountingSystemInfo
            EntityRows.Ensure(TableName, GetType(CLS_AccountingSystemInfo), "Id int not null primary key", ConnectionString)
            Return EntityRows.Load(Of CLS_AccountingSystemInfo)(TableName, "Code = @p0", ConnectionString, code).FirstOrDefault()
        End Function
    End Class
End Namespace
