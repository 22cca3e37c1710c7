' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_DatabaseConnectionInfo
        Public Enum eDatabaseType
            AdminPaq_SQLSERVER
            Microsoft_SQLServer
            SqlServer
            SQL_Server
            Sql2005
            Unknown
        End Enum
        Public Property ProgramName As String = ""
        Public Property ProgramSectionName As String = ""
        Public Property DatabaseType As eDatabaseType
        Public Property UserName As String = ""
        Public Property Server As String = ""
        Public Property Password As String = ""
        Public Property Database As String = ""
        Public Property Id As Integer
        Public Property BookId As Integer
    End Class
End Namespace
