' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo: one SQL Server database and its login.
Namespace LORVAVEX.PROCNASA.DataAccess.EntityObjects
    Public Class CLS_SQLConnectionInfo
        Public Property Server As String
        Public Property User As String
        Public Property Password As String
        Public Property Database As String

        Public Sub New(Server As String, User As String, Password As String, Database As String)
            Me.Server = Server : Me.User = User : Me.Password = Password : Me.Database = Database
        End Sub

        Public Function ConnectionString(Optional OtherDatabase As String = Nothing) As String
            Return SqlHelper.BuildSQLConnectionString(Server, User, Password, If(OtherDatabase, Database))
        End Function
    End Class
End Namespace
