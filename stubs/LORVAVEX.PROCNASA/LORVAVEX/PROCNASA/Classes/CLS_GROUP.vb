' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_GROUP: the user groups (table GRUPOS) and the user-group relations
' (table GRUPOS_USUARIOS) of a password or DbMinetra database.
Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_GROUP
        Inherits CLS_ELEMENTO

        Public Property Description As String

        Public Shared Function GetAllGroups(ConnectionString As String) As DataTable
            Return CLS_DBMINETRA.GetAll("GRUPOS", ConnectionString)
        End Function

        Public Shared Function GetAllRelations(ConnectionString As String) As DataTable
            Return CLS_DBMINETRA.GetAll("GRUPOS_USUARIOS", ConnectionString)
        End Function

        Public Shared Function GetEntityObject(Row As DataRow) As CLS_GROUP
            Return New CLS_GROUP With {.ID = CInt(If(IsDBNull(Row("CVE_ENC")), 0, Row("CVE_ENC"))), .Nombre = Row("GROUP_NAME").ToString(), .Description = Row("GROUP_DESCRIPTION").ToString()}
        End Function

        ''' <summary>Adds the group to the DbMinetra database (CONFIG_CORP) for the licence; returns its new id there.</summary>
        Public Function SaveInDbMinetra(ProjectId As Integer, License As String) As Integer
            Return CLS_DBMINETRA.Insert("GRUPOS", [GLOBAL].CONFIG_CORP.DbMinetraConnectionString, {"GROUP_NAME", "GROUP_DESCRIPTION", "LICENSE_SERIAL"}, Nombre, Description, License)
        End Function
    End Class
End Namespace
