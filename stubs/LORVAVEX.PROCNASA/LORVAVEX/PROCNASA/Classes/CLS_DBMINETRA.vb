' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_DBMINETRA: the record of users imported into the corporate
' (DbMinetra) database, and the tables that users, groups and puestos keep there and in a project's password database.
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_DBMINETRA
        Private Shared ReadOnly Tables As New Dictionary(Of String, String) From {
            {"USUARIOS", "CVE_ENC int not null primary key, LOGIN nvarchar(50), PASSWORD nvarchar(100), NOMBRE nvarchar(200), INICPW nvarchar(10), EMAIL nvarchar(200), GROUPID int, CVEPUESS int, PERMISOS nvarchar(1000)"},
            {"GRUPOS", "CVE_ENC int not null primary key, GROUP_NAME nvarchar(100), GROUP_DESCRIPTION nvarchar(200), LICENSE_SERIAL nvarchar(100)"},
            {"PUESTOS", "CVE_ENC int not null primary key, CVEPUESS nvarchar(20), DESPUESS nvarchar(200), LICENSE_SERIAL nvarchar(100)"},
            {"GRUPOS_USUARIOS", "USER_ID int, GROUP_ID int, CREATE_DATE datetime, CREATE_USER nvarchar(50)"},
            {"IMPORTACIONES", "CVE_ENC int not null primary key, INICPW nvarchar(10), USER_ID int, RELATION_ID int, NEW_USER_ID int, PROJECT_ID int, LICENSE_SERIAL nvarchar(100)"}}

        ''' <summary>The rows of the table (created empty when missing).</summary>
        Friend Shared Function GetAll(Table As String, ConnectionString As String) As DataTable
            If Not DataAccess.SqlHelper.TableExists(Table, ConnectionString) Then DataAccess.SqlHelper.ExecuteNonQuery(String.Format("CREATE TABLE {0} ({1})", Table, Tables(Table)), ConnectionString)
            Dim dt = DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM " & Table, ConnectionString)
            dt.TableName = Table
            Return dt
        End Function

        ''' <summary>Inserts a row (values bound as parameters); with a CVE_ENC key, numbers it next and returns that number.</summary>
        Friend Shared Function Insert(Table As String, ConnectionString As String, Columns As String(), ParamArray Values As Object()) As Integer
            Dim keyed = GetAll(Table, ConnectionString).Columns.Contains("CVE_ENC")
            Dim id = If(keyed, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT ISNULL(MAX(CVE_ENC), 0) + 1 FROM " & Table, ConnectionString)), 0)
            If keyed Then Columns = {"CVE_ENC"}.Concat(Columns).ToArray() : Values = {CObj(id)}.Concat(Values).ToArray()
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(String.Format("INSERT INTO {0} ({1}) VALUES ({2})", Table, String.Join(", ", Columns), String.Join(", ", Values.Select(Function(v, i) "@p" & i))), cn)
                For i = 0 To Values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
                Next
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
            Return id
        End Function

        ''' <summary>Records in DbMinetra that the project's user (initials, id) was imported under the new id; returns the record's number.</summary>
        Public Shared Function SaveRelationImport(Iniciales As String, UserId As Integer, RelationId As Integer, NewUserId As Integer, ProjectId As Integer, License As String) As Integer
            Return Insert("IMPORTACIONES", [GLOBAL].CONFIG_CORP.DbMinetraConnectionString, {"INICPW", "USER_ID", "RELATION_ID", "NEW_USER_ID", "PROJECT_ID", "LICENSE_SERIAL"},
                          Iniciales, UserId, RelationId, NewUserId, ProjectId, License)
        End Function
    End Class
End Namespace
