' Stand-in for the maker's LORVAVEX.PROCNASA.DataAccess.SqlHelper: runs SQL through System.Data.SqlClient.
' When CHKConnections is set, commands join its shared connection and transaction.
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class SqlHelper
        ''' <summary>The process-wide shared connection/transaction pair, set by callers around a unit of work.</summary>
        Public Shared Property CHKConnections As Clases.CLS_CHKConnections

        Public Shared Function BuildSQLConnectionString(Server As String, User As String, Password As String, Database As String) As String
            Return New SqlConnectionStringBuilder With {.DataSource = Server, .UserID = User, .Password = Password, .InitialCatalog = Database}.ConnectionString
        End Function

        ''' <summary>The shared connection and transaction, when CHKConnections is open on the database of ConnectionString.</summary>
        Public Shared Function GetCHKConnections(ConnectionString As String) As Tuple(Of SqlConnection, SqlTransaction)
            Dim chk = CHKConnections
            If chk Is Nothing OrElse chk.ConnectionEbook Is Nothing Then Return Nothing
            If Not String.IsNullOrEmpty(ConnectionString) Then
                Dim a As New SqlConnectionStringBuilder(ConnectionString), b As New SqlConnectionStringBuilder(chk.ConnectionEbook.ConnectionString)
                If Not (String.Equals(a.DataSource, b.DataSource, StringComparison.OrdinalIgnoreCase) AndAlso
                        String.Equals(a.InitialCatalog, b.InitialCatalog, StringComparison.OrdinalIgnoreCase)) Then Return Nothing
            End If
            Return Tuple.Create(chk.ConnectionEbook, chk.TransactionEbook)
        End Function

        ''' <summary>Runs Work on a command bound to the shared connection, or to a new connection that is closed afterwards.</summary>
        Private Shared Function Run(Of T)(Sql As String, ConnectionString As String, Timeout As Integer, Type As CommandType, Work As Func(Of SqlCommand, T)) As T
            Dim shared_ = GetCHKConnections(ConnectionString)
            Dim cn As SqlConnection = If(shared_ IsNot Nothing, shared_.Item1, New SqlConnection(ConnectionString))
            Try
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using cmd As New SqlCommand(Sql, cn, If(shared_ IsNot Nothing, shared_.Item2, Nothing))
                    cmd.CommandType = Type
                    If Timeout >= 0 Then cmd.CommandTimeout = Timeout
                    Return Work(cmd)
                End Using
            Finally
                If shared_ Is Nothing Then cn.Dispose()
            End Try
        End Function

        Private Shared Function Fill(cmd As SqlCommand) As DataTable
            Dim dt As New DataTable()
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Shared Function ExecuteDatatable(Sql As String, ConnectionString As String, Optional Timeout As Integer = -1) As DataTable
            Return Run(Sql, ConnectionString, Timeout, CommandType.Text, AddressOf Fill)
        End Function

        ''' <summary>Runs the query on a connection the caller owns (opened if closed, left open: its session's temp tables stay).</summary>
        Public Shared Function ExecuteDatatable(Sql As String, Connection As SqlConnection, Optional Timeout As Integer = -1) As DataTable
            Return OnConnection(Sql, Connection, Nothing, Timeout, AddressOf Fill)
        End Function

        Public Shared Function ExecuteDatatable(Sql As String, Transaction As SqlTransaction, Optional Timeout As Integer = -1) As DataTable
            Return OnConnection(Sql, Transaction.Connection, Transaction, Timeout, AddressOf Fill)
        End Function

        Public Shared Function ExecuteScalar(Sql As String, Connection As SqlConnection, Transaction As SqlTransaction, Optional Timeout As Integer = -1) As Object
            Return OnConnection(Sql, Connection, Transaction, Timeout, Function(c) c.ExecuteScalar())
        End Function

        Private Shared Function OnConnection(Of T)(Sql As String, Connection As SqlConnection, Transaction As SqlTransaction, Timeout As Integer, Work As Func(Of SqlCommand, T)) As T
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Using cmd As New SqlCommand(Sql, Connection, Transaction)
                If Timeout >= 0 Then cmd.CommandTimeout = Timeout
                Return Work(cmd)
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(Sql As String, ConnectionString As String, Optional Timeout As Integer = -1) As Integer
            Return Run(Sql, ConnectionString, Timeout, CommandType.Text, Function(c) c.ExecuteNonQuery())
        End Function

        ''' <summary>Runs the statement on an open connection the caller owns, inside Transaction when given.</summary>
        Public Shared Function ExecuteNonQuery(Sql As String, Connection As SqlConnection, Transaction As SqlTransaction, Optional Timeout As Integer = -1) As Integer
            Using cmd As New SqlCommand(Sql, Connection, Transaction)
                If Timeout >= 0 Then cmd.CommandTimeout = Timeout
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function ExecuteScalar(Sql As String, ConnectionString As String, Optional Timeout As Integer = -1) As Object
            Return Run(Sql, ConnectionString, Timeout, CommandType.Text, Function(c) c.ExecuteScalar())
        End Function

        Private Shared Sub AddParameters(cmd As SqlCommand, Parameters As Hashtable, Optional Outputs As Hashtable = Nothing)
            If Parameters IsNot Nothing Then
                For Each k As DictionaryEntry In Parameters
                    cmd.Parameters.AddWithValue(CStr(k.Key), If(k.Value, DBNull.Value))
                Next
            End If
            If Outputs IsNot Nothing Then
                For Each k As DictionaryEntry In Outputs
                    Dim p = cmd.Parameters.AddWithValue(CStr(k.Key), If(k.Value, DBNull.Value))
                    p.Direction = ParameterDirection.InputOutput
                    If TypeOf k.Value Is String Then p.Size = -1
                Next
            End If
        End Sub

        Public Shared Function GetTableFromStoredProcedure(Name As String, Parameters As Hashtable, ConnectionString As String, Optional Timeout As Integer = -1) As DataTable
            Return Run(Name, ConnectionString, Timeout, CommandType.StoredProcedure, Function(c)
                                                                                          AddParameters(c, Parameters)
                                                                                          Return Fill(c)
                                                                                      End Function)
        End Function

        Public Shared Function GetDataSetFromStoredProcedure(Name As String, Parameters As Hashtable, ConnectionString As String, Optional Timeout As Integer = -1) As DataSet
            Return Run(Name, ConnectionString, Timeout, CommandType.StoredProcedure, Function(c)
                                                                                          AddParameters(c, Parameters)
                                                                                          Dim ds As New DataSet()
                                                                                          Using da As New SqlDataAdapter(c)
                                                                                              da.Fill(ds)
                                                                                          End Using
                                                                                          Return ds
                                                                                      End Function)
        End Function

        Public Shared Function ExecuteStoredProcedure(Name As String, Parameters As Hashtable, ConnectionString As String) As Integer
            Return ExecuteStoredProcedure(Name, Parameters, Nothing, ConnectionString, -1)
        End Function

        ''' <summary>Runs the procedure; the Outputs entries go as input/output parameters and come back with their values.</summary>
        Public Shared Function ExecuteStoredProcedure(Name As String, Parameters As Hashtable, Outputs As Hashtable, ConnectionString As String, Timeout As Integer) As Integer
            Return Run(Name, ConnectionString, Timeout, CommandType.StoredProcedure, Function(c)
                                                                                          AddParameters(c, Parameters, Outputs)
                                                                                          Dim n = c.ExecuteNonQuery()
                                                                                          If Outputs IsNot Nothing Then
                                                                                              For Each k In Outputs.Keys.Cast(Of Object).ToList()
                                                                                                  Outputs(k) = c.Parameters(CStr(k)).Value
                                                                                              Next
                                                                                          End If
                                                                                          Return n
                                                                                      End Function)
        End Function

        Public Shared Function StoreProcedureExists(Name As String, Optional ConnectionString As String = Nothing) As Boolean
            Return ObjectExists(Name, "P", ConnectionString)
        End Function

        Public Shared Function TableExists(Name As String, Optional ConnectionString As String = Nothing) As Boolean
            Return ObjectExists(Name, "U", ConnectionString)
        End Function

        Private Shared Function ObjectExists(Name As String, Type As String, ConnectionString As String) As Boolean
            If String.IsNullOrEmpty(ConnectionString) Then ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Return Run("SELECT COUNT(*) FROM sys.objects WHERE name = @name AND type = @type", ConnectionString, 0, CommandType.Text,
                       Function(c)
                           c.Parameters.AddWithValue("@name", Name)
                           c.Parameters.AddWithValue("@type", Type)
                           Return Convert.ToInt32(c.ExecuteScalar()) > 0
                       End Function)
        End Function

        Public Shared Function VerifyDatabaseConnection(ConnectionString As String) As Boolean
            Try
                ' Unpooled: a database that doesn't exist yet leaves no error in the pool for the connections made once it is created.
                Using cn As New SqlConnection(New SqlConnectionStringBuilder(ConnectionString) With {.Pooling = False}.ConnectionString)
                    cn.Open()
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function

        Public Shared Function VerifyDatabaseConnection(Server As String, User As String, Password As String, Database As String) As Boolean
            Return VerifyDatabaseConnection(BuildSQLConnectionString(Server, User, Password, Database))
        End Function

        Public Shared Function VerifyDatabaseConnectionWithWindowsAuth(Server As String, Database As String) As Boolean
            Return VerifyDatabaseConnection(New SqlConnectionStringBuilder With {.DataSource = Server, .InitialCatalog = Database, .IntegratedSecurity = True}.ConnectionString)
        End Function

        ''' <summary>Date of the newest full backup of Database recorded in msdb (DateTime.MinValue when none).</summary>
        Public Shared Function VerifyLastBackup(Database As String) As DateTime
            Dim v = Run("SELECT MAX(backup_finish_date) FROM msdb.dbo.backupset WHERE database_name = @db AND type = 'D'",
                        [GLOBAL].CONFIG.SystemConnectionString, 0, CommandType.Text,
                        Function(c)
                            c.Parameters.AddWithValue("@db", Database)
                            Return c.ExecuteScalar()
                        End Function)
            Return If(v Is Nothing OrElse v Is DBNull.Value, DateTime.MinValue, CDate(v))
        End Function

        ''' <summary>True when the SQL Server host answers on its TCP port (the one after a comma, else 1433) within TimeoutSeconds.</summary>
        Public Shared Function IsHostAvailable(Server As String, TimeoutSeconds As Integer) As Boolean
            Dim host = Server.Split(","c)(0).Split("\"c)(0).Trim()
            Dim port = If(Server.Contains(","), CInt(Server.Split(","c)(1).Trim()), 1433)
            If host = "." OrElse host.Equals("(local)", StringComparison.OrdinalIgnoreCase) Then host = "127.0.0.1"
            Try
                Using tcp As New Net.Sockets.TcpClient()
                    Return tcp.ConnectAsync(host, port).Wait(TimeoutSeconds * 1000) AndAlso tcp.Connected
                End Using
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
