' Runs SQL text against SQL Server through three public helpers that share one connection policy.
' When SqlHelper.CHKConnections is set and GetCHKConnections returns a connection and transaction
' for this object's connection string, the command joins that pair and leaves it open for its
' owner. Otherwise each call opens its own connection and closes it in Finally. Parameters are
' added by name from two parallel arrays through SetCommandParameters. The connection string is
' read from the global configuration at construction and can be replaced through the property
' before any call.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones
Public Class CLS_BaseDataObject

#Region "Declaraciones"
    Private m_ConnectionString As String
#End Region

#Region "Propiedades"

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

#End Region

#Region "Constructores"
    Public Sub New()
        ' The string is copied only when the global configuration exists and holds a non-empty
        ' system connection string; otherwise ConnectionString stays Nothing until a caller sets
        ' it.
        If (LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString.ToString()
    End Sub
#End Region

#Region "Métodos"

#Region "Base Methods"
    Public Function ExecuteNonQuery(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As Integer
        Dim result As Integer
        Dim conn As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing
        ' Ownership starts True only when there is no shared connection registry; the branch below
        ' sets it True again when the registry has no entry for this connection string.
        Dim ownsConn As Boolean = SqlHelper.CHKConnections Is Nothing

        If SqlHelper.CHKConnections IsNot Nothing Then
            Dim cnt As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
            If cnt IsNot Nothing Then
                conn = cnt.Item1
                ' The shared transaction is passed because a command on a connection with a
                ' pending transaction must be enlisted in it; ownsConn stays False, so Finally
                ' leaves this connection open.
                command = New SqlCommand(CommandText, cnt.Item1, cnt.Item2)
            Else
                conn = New SqlConnection(ConnectionString)
                conn.Open()
                ownsConn = True
                command = New SqlCommand(CommandText, conn)
            End If
        Else
            conn = New SqlConnection(ConnectionString)
            conn.Open()

            command = New SqlCommand(CommandText, conn)
        End If
        ' The connection is opened before Try, so Finally only runs once conn and command both
        ' exist.
        Try
        ' CommandTimeout is in seconds, so this allows two minutes; ExecuteDatatable allows 480.
        command.CommandTimeout = 120

        ' A Nothing name array means no parameters at all; the values array is not checked on this
        ' path.
        If ParamNames IsNot Nothing Then SetCommandParameters(command, ParamNames, ParamValues)

        result = command.ExecuteNonQuery()

        Finally
        ' Only a connection opened by this call is closed; a shared one stays with its owner and
        ' its transaction.
        If ownsConn Then
            conn.Close()
            If conn IsNot Nothing Then conn.Dispose()
        End If

        If command IsNot Nothing Then command.Dispose()
        End Try

        Return result
    End Function

    Public Function ExecuteScalar(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As Object
        Dim result As Object
        Dim conn As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing
        Dim ownsConn As Boolean = SqlHelper.CHKConnections Is Nothing

        If SqlHelper.CHKConnections IsNot Nothing Then
            Dim cnx As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
            If cnx IsNot Nothing Then
                conn = cnx.Item1
                command = New SqlCommand(CommandText, cnx.Item1, cnx.Item2)
            Else
                conn = New SqlConnection(ConnectionString)
                conn.Open()
                ownsConn = True

                command = New SqlCommand(CommandText, conn)

            End If
        Else
            conn = New SqlConnection(ConnectionString)
            conn.Open()

            command = New SqlCommand(CommandText, conn)
        End If

        Try
        command.CommandTimeout = 120

        If ParamNames IsNot Nothing Then SetCommandParameters(command, ParamNames, ParamValues)

        ' Returns the first column of the first row, or Nothing when there are no rows; a database
        ' NULL comes back as DBNull.Value.
        result = command.ExecuteScalar()

        Finally
        If ownsConn Then
            conn.Close()
            If conn IsNot Nothing Then conn.Dispose()
        End If

        If command IsNot Nothing Then command.Dispose()
        End Try

        Return result
    End Function

    Public Function ExecuteDatatable(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As DataTable
        Dim result As New DataTable
        Dim conn As SqlConnection = Nothing
        Dim command As SqlCommand = Nothing
        Dim DataAdapter As SqlDataAdapter
        Dim ownsConn As Boolean = SqlHelper.CHKConnections Is Nothing

        If SqlHelper.CHKConnections IsNot Nothing Then
            Dim cnx As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
            If cnx IsNot Nothing Then
                conn = cnx.Item1
                command = New SqlCommand(CommandText, cnx.Item1, cnx.Item2)
            Else
                conn = New SqlConnection(ConnectionString)
                conn.Open()
                ownsConn = True
                command = New SqlCommand(CommandText, conn)
            End If
        Else
            conn = New SqlConnection(ConnectionString)
            conn.Open()
            command = New SqlCommand(CommandText, conn)
        End If

        Try
        command.CommandTimeout = 480

        If ParamNames IsNot Nothing Then SetCommandParameters(command, ParamNames, ParamValues)

        ' The adapter uses the already-open connection, so Fill leaves it open; with no rows the
        ' result is an empty table rather than Nothing.
        DataAdapter = New SqlDataAdapter(command)

        DataAdapter.Fill(result)

        Finally
        If ownsConn Then
            conn.Close()
            If conn IsNot Nothing Then conn.Dispose()
        End If
        If command IsNot Nothing Then command.Dispose()
        If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
        End Try

        Return result
    End Function

    Private Sub SetCommandParameters(ByVal Command As SqlCommand, ByVal ParamNames As String(), ByVal ParamValues As Object())
        Dim i As Integer
        ' Names and values are paired by index, e.g. {"@id","@tipo"} with {5,"A"}; if the lengths
        ' differ, no parameter is added and the command runs without any.
        If ParamNames.Length = ParamValues.Length Then
            For i = 0 To ParamNames.Length - 1
                ' AddWithValue infers each parameter's SQL type from the runtime type of its
                ' value.
                Command.Parameters.AddWithValue(ParamNames(i), ParamValues(i))
            Next
        End If
    End Sub

#End Region

#End Region

End Class
