' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection:
' the outside databases a program section connects to, kept as rows of dbDatabaseConnection, and their connection strings.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_DatabaseConnection
        Private Const TableName As String = "dbDatabaseConnection"
        Public Property ConnectionString As String = ""

        ''' <summary>The connections whose program and section match the given ones (an empty one matches all).</summary>
        Public Function FindBy(info As CLS_DatabaseConnectionInfo) As List(Of CLS_DatabaseConnectionInfo)
            Ensure(TableName, GetType(CLS_DatabaseConnectionInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of CLS_DatabaseConnectionInfo)(TableName, "(@p0 = '' or ProgramName = @p0) and (@p1 = '' or ProgramSectionName = @p1) order by Id", ConnectionString,
                                                       If(info.ProgramName, ""), If(info.ProgramSectionName, ""))
        End Function

        ''' <summary>The connection of this program section, Nothing when none is stored.</summary>
        Public Function GetEntityObject(programName As String, programSectionName As String) As CLS_DatabaseConnectionInfo
            Return FindBy(New CLS_DatabaseConnectionInfo With {.ProgramName = If(programName, ""), .ProgramSectionName = If(programSectionName, "")}).FirstOrDefault()
        End Function

        ''' <summary>Stores the connection (replacing the one of the same program section); returns its Id.</summary>
        Public Function Save(info As CLS_DatabaseConnectionInfo) As Integer
            Dim stored = GetEntityObject(info.ProgramName, info.ProgramSectionName)
            If info.Id <= 0 AndAlso stored IsNot Nothing Then info.Id = stored.Id
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function

        Public Shared Function GetConnectionString(info As CLS_DatabaseConnectionInfo) As String
            If info Is Nothing Then Return ""
            Dim b As New SqlConnectionStringBuilder With {.DataSource = info.Server, .InitialCatalog = info.Database}
            If String.IsNullOrEmpty(info.UserName) Then
                b.IntegratedSecurity = True
            Else
                b.UserID = info.UserName
                b.Password = info.Password
            End If
            Return b.ConnectionString
        End Function
    End Class
End Namespace
