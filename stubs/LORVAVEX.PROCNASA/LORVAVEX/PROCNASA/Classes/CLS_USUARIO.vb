' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_USUARIO: the users kept in table USUARIOS of the
' password database (CONFIG.PassConnectionString); the table is described in this project's README.md.
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_USUARIO
        Inherits CLS_ELEMENTO

        Public Property Login As String
        Public Property Password As String
        Public Property Iniciales As String
        Public Property Email As String
        Public Property GroupId As Integer
        Public Property Puesto As Integer

        Private Shared Function Query(Sql As String, ConnectionString As String, ParamArray Values As Object()) As DataTable
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql, cn), da As New SqlDataAdapter(cmd)
                For i = 0 To Values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Dim dt As New DataTable("USUARIOS")
                da.Fill(dt)
                Return dt
            End Using
        End Function

        Private Shared Function Field(Row As DataRow, Name As String) As Object
            Return If(Row.Table.Columns.Contains(Name) AndAlso Row(Name) IsNot DBNull.Value, Row(Name), Nothing)
        End Function

        Public Shared Function GetEntityObject(Row As DataRow) As CLS_USUARIO
            Return New CLS_USUARIO With {
                .ID = CInt(If(Field(Row, "CVE_ENC"), 0)), .Login = CStr(Field(Row, "LOGIN")), .Password = CStr(Field(Row, "PASSWORD")),
                .Nombre = CStr(Field(Row, "NOMBRE")), .Iniciales = CStr(Field(Row, "INICPW")), .Email = CStr(Field(Row, "EMAIL")),
                .GroupId = CInt(If(Field(Row, "GROUPID"), 0)), .Puesto = CInt(If(Field(Row, "CVEPUESS"), 0)),
                .PermisosString = If(CStr(Field(Row, "PERMISOS")), "")}
        End Function

        Public Shared Function GetAllUsuario_(ConnectionString As String) As DataTable
            Return Query("SELECT * FROM USUARIOS ORDER BY CVE_ENC", ConnectionString)
        End Function

        ''' <summary>True when a user has this login and password.</summary>
        Public Shared Function ExistUsuario_(Login As String, Password As String) As Boolean
            Return Query("SELECT * FROM USUARIOS WHERE LOGIN = @p0 AND PASSWORD = @p1", [GLOBAL].CONFIG.PassConnectionString, Login, Password).Rows.Count > 0
        End Function

        ''' <summary>The user with this login, or Nothing.</summary>
        Public Shared Function GetUsuaurioByLogin_(Login As String) As CLS_USUARIO
            Dim dt = Query("SELECT * FROM USUARIOS WHERE LOGIN = @p0", [GLOBAL].CONFIG.PassConnectionString, Login)
            Return If(dt.Rows.Count = 0, Nothing, GetEntityObject(dt.Rows(0)))
        End Function

        ''' <summary>The user registered first, or Nothing.</summary>
        Public Shared Function GetFirstUser() As CLS_USUARIO
            Dim dt = Query("SELECT TOP 1 * FROM USUARIOS ORDER BY CVE_ENC", [GLOBAL].CONFIG.PassConnectionString)
            Return If(dt.Rows.Count = 0, Nothing, GetEntityObject(dt.Rows(0)))
        End Function

        ''' <summary>The users of the DbMinetra database.</summary>
        Public Shared Function GetAllUsuarioDbMinetra(ConnectionString As String) As DataTable
            Return CLS_DBMINETRA.GetAll("USUARIOS", ConnectionString)
        End Function

        ''' <summary>Adds the user to the DbMinetra database (CONFIG_CORP) with its group and puesto, and its group relation
        ''' (creation date and user from the project's relation row); returns the user's new id there.</summary>
        Public Function ImportToDbMinetra(Relation As DataRow, License As String) As Integer
            Dim cs = [GLOBAL].CONFIG_CORP.DbMinetraConnectionString
            Dim id = CLS_DBMINETRA.Insert("USUARIOS", cs, {"LOGIN", "PASSWORD", "NOMBRE", "INICPW", "EMAIL", "GROUPID", "CVEPUESS", "PERMISOS"}, Login, Password, Nombre, Iniciales, Email, GroupId, Puesto, PermisosString)
            CLS_DBMINETRA.Insert("GRUPOS_USUARIOS", cs, {"USER_ID", "GROUP_ID", "CREATE_DATE", "CREATE_USER"}, id, GroupId, Relation("CREATE_DATE"), Relation("CREATE_USER"))
            Return id
        End Function
    End Class
End Namespace
