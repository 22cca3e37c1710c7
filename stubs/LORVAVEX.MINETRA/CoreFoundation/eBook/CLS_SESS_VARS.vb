' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_SESS_VARS: a session of named values kept in
' the system database (dbSESS_VARS, one row a value) under the session's id, for a framework process to read them later.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook
    Public Class CLS_SESS_VARS
        Private Const Vars As String = "dbSESS_VARS"
        Private ReadOnly SessionId As String = Guid.NewGuid().ToString("N")
        Public Property ConnectionString As String = ""

        Private Sub Ensure()
            If Not TableExists(Vars, ConnectionString) Then Exec(String.Format("create table {0} (SessionId nvarchar(40) not null, VarName nvarchar(200) not null, VarValue nvarchar(max) null)", Vars), ConnectionString)
        End Sub

        Public Function getSessionId() As String
            Return SessionId
        End Function

        ''' <summary>Sets the session's value of this name.</summary>
        Public Sub putVar(name As String, value As Object)
            Ensure()
            Exec(String.Format("delete from {0} where SessionId = @p0 and VarName = @p1", Vars), ConnectionString, SessionId, name)
            Exec(String.Format("insert into {0} (SessionId, VarName, VarValue) values (@p0, @p1, @p2)", Vars), ConnectionString, SessionId, name, Convert.ToString(value))
        End Sub

        ''' <summary>The session's value of this name, "" when it has none.</summary>
        Public Function getVar(name As String) As String
            Ensure()
            Return Convert.ToString(Scalar(String.Format("select VarValue from {0} where SessionId = @p0 and VarName = @p1", Vars), ConnectionString, SessionId, name))
        End Function

        ''' <summary>The values of session sessionId (name -> value), in the order they were put.</summary>
        Friend Shared Function GetVars(sessionId As String, connectionString As String) As List(Of KeyValuePair(Of String, String))
            If Not TableExists(Vars, connectionString) Then Return New List(Of KeyValuePair(Of String, String))
            Return Table(String.Format("select VarName, VarValue from {0} where SessionId = @p0", Vars), connectionString, sessionId).Rows.Cast(Of DataRow)().
                Select(Function(r) New KeyValuePair(Of String, String)(CStr(r("VarName")), Convert.ToString(r("VarValue")))).ToList()
        End Function

        ''' <summary>Ends the session: its values are removed.</summary>
        Public Sub closeSession()
            Ensure()
            Exec(String.Format("delete from {0} where SessionId = @p0", Vars), ConnectionString, SessionId)
        End Sub
    End Class
End Namespace
