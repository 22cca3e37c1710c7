''' <summary>
''' Runs SQL text against SQL Server in three result shapes: an affected-row count, a single scalar
''' value, or a filled DataTable. Each method first decides who owns the connection. When
''' PROCNASA.DataAccess.SqlHelper.CHKConnections is set, it takes a connection and transaction pair
''' from GetCHKConnections keyed by ConnectionString and leaves that connection open afterwards.
''' Otherwise it opens its own connection and closes and disposes it in Finally. Parameters are
''' bound by position through SetCommandParameters, and ConnectionString is seeded from the global
''' config at construction but can be reassigned before any call.
''' </summary>
Public Class CLS_BaseDataObject

    Public Sub New()
        ' The string is copied only when the global config exists and its connection string is
        ' non-empty; otherwise ConnectionString stays Nothing until a caller assigns it.
        If PROCNASA.[GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString.ToString
            End If
        End If
    End Sub

#Region "PublicProperty"
	Private m_ConnectionString As String
	Public Property ConnectionString() As String
		Get
			Return m_ConnectionString
		End Get
		Set(ByVal Value As String)
			m_ConnectionString = Value
		End Set
	End Property

#End Region

    Public Function ExecuteNonQuery(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As Integer
        Dim sqlConnection As SqlClient.SqlConnection
        Dim sqlCommand As SqlClient.SqlCommand
        Dim result As Integer

        ' With the shared connection, the command is built with the transaction in Item2, so the
        ' statement commits or rolls back with that transaction rather than here.
        If PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then

            Dim tmpConnection = PROCNASA.DataAccess.SqlHelper.GetCHKConnections(ConnectionString)

            If tmpConnection IsNot Nothing Then
                sqlConnection = tmpConnection.Item1
                sqlCommand = New SqlClient.SqlCommand(CommandText, sqlConnection, tmpConnection.Item2)
            End If

        Else
            sqlConnection = New SqlClient.SqlConnection(ConnectionString)
            sqlConnection.Open()
            sqlCommand = New SqlClient.SqlCommand(CommandText, sqlConnection)
        End If

        Try
        ' The timeout is 120 seconds for this method and ExecuteScalar, while ExecuteDatatable
        ' allows 480.
        sqlCommand.CommandTimeout = 120
        If ParamNames IsNot Nothing Then SetCommandParameters(sqlCommand, ParamNames, ParamValues)

        ' The result is the affected-row count that SqlCommand.ExecuteNonQuery reports.
        result = sqlCommand.ExecuteNonQuery()

        Finally
        ' Finally tests CHKConnections again instead of recording which branch ran, and closes
        ' only a connection this method opened, so a shared connection stays usable for later
        ' calls in the same transaction.
        If PROCNASA.DataAccess.SqlHelper.CHKConnections Is Nothing Then
            sqlConnection.Close() : If sqlConnection IsNot Nothing Then sqlConnection.Dispose()
        End If

        If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
        End Try

        Return result
    End Function

    Public Function ExecuteScalar(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As Object
        Dim sqlConnection As SqlClient.SqlConnection
        Dim sqlCommand As SqlClient.SqlCommand
        Dim result As Object

        If PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then

            Dim tmpConnection = PROCNASA.DataAccess.SqlHelper.GetCHKConnections(ConnectionString)

            If tmpConnection IsNot Nothing Then
                sqlConnection = tmpConnection.Item1
                sqlCommand = New SqlClient.SqlCommand(CommandText, sqlConnection, tmpConnection.Item2)
            End If

        Else
            sqlConnection = New SqlClient.SqlConnection(ConnectionString)
            sqlConnection.Open()
            sqlCommand = New SqlClient.SqlCommand(CommandText, sqlConnection)
        End If

        Try
        sqlCommand.CommandTimeout = 120
        If ParamNames IsNot Nothing Then SetCommandParameters(sqlCommand, ParamNames, ParamValues)

        ' SqlCommand.ExecuteScalar gives the first column of the first row: Nothing when there are
        ' no rows, and DBNull.Value when that cell is SQL NULL.
        result = sqlCommand.ExecuteScalar()

        Finally
        If PROCNASA.DataAccess.SqlHelper.CHKConnections Is Nothing Then
            sqlConnection.Close() : If sqlConnection IsNot Nothing Then sqlConnection.Dispose()
        End If

        If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
        End Try

        Return result
    End Function

    Public Function ExecuteDatatable(ByVal CommandText As String, ByVal ParamNames As String(), ByVal ParamValues As Object()) As DataTable
        Dim sqlConnection As SqlClient.SqlConnection
        Dim sqlCommand As SqlClient.SqlCommand
        Dim sqlAdapter As SqlClient.SqlDataAdapter
        Dim dataTable As New DataTable()

        If PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then

            Dim tmpConnection = PROCNASA.DataAccess.SqlHelper.GetCHKConnections(ConnectionString)

            If tmpConnection IsNot Nothing Then
                sqlConnection = tmpConnection.Item1
                sqlCommand = New SqlClient.SqlCommand(CommandText, tmpConnection.Item1, tmpConnection.Item2)
            End If

        Else
            sqlConnection = New SqlClient.SqlConnection(ConnectionString)
            sqlConnection.Open()
            sqlCommand = New SqlClient.SqlCommand(CommandText, sqlConnection)
        End If

        Try
        ' This timeout is 480 seconds, four times the 120 used by the other two methods, for
        ' queries that return whole tables.
        sqlCommand.CommandTimeout = 480
        If ParamNames IsNot Nothing Then SetCommandParameters(sqlCommand, ParamNames, ParamValues)

        ' The command becomes the adapter's SelectCommand. Because the connection is already open,
        ' Fill leaves its state alone, and closing stays with Finally.
        sqlAdapter = New SqlClient.SqlDataAdapter(sqlCommand)
        sqlAdapter.Fill(dataTable)

        Finally
        If PROCNASA.DataAccess.SqlHelper.CHKConnections Is Nothing Then
            sqlConnection.Close() : If sqlConnection IsNot Nothing Then sqlConnection.Dispose()
        End If

        If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
        If sqlAdapter IsNot Nothing Then sqlAdapter.Dispose()
        End Try

        ' The table is created before any database work, so a query with no rows still returns a
        ' table object with the result's columns and zero rows.
        Return dataTable
    End Function

#Region "Internal Methods"

    Private Sub SetCommandParameters(ByVal Command As SqlClient.SqlCommand, ByVal ParamNames As String(), ByVal ParamValues As Object())
        Dim i As Integer

        If ParamNames.Length = ParamValues.Length Then
            For i = 0 To ParamNames.Length - 1
                Command.Parameters.AddWithValue(ParamNames(i), ParamValues(i))
            Next
        End If
    End Sub

#End Region

End Class
