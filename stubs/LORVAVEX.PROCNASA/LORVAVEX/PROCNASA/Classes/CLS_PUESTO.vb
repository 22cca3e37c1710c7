' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_PUESTO: the users' positions (table PUESTOS: code CVEPUESS,
' description DESPUESS) of a password or DbMinetra database.
Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_PUESTO
        Inherits CLS_ELEMENTO

        Public Property Clave As String

        Public Shared Function GetAllPuestos(ConnectionString As String) As DataTable
            Return CLS_DBMINETRA.GetAll("PUESTOS", ConnectionString)
        End Function

        Public Shared Function GetEntityObject(Row As DataRow) As CLS_PUESTO
            Return New CLS_PUESTO With {.ID = CInt(If(IsDBNull(Row("CVE_ENC")), 0, Row("CVE_ENC"))), .Clave = Row("CVEPUESS").ToString(), .Nombre = Row("DESPUESS").ToString()}
        End Function

        ''' <summary>Adds the puesto to the DbMinetra database (CONFIG_CORP) for the licence; returns its new id there.</summary>
        Public Function SaveInDbMinetra(License As String) As Integer
            Return CLS_DBMINETRA.Insert("PUESTOS", [GLOBAL].CONFIG_CORP.DbMinetraConnectionString, {"CVEPUESS", "DESPUESS", "LICENSE_SERIAL"}, Clave, Nombre, License)
        End Function
    End Class
End Namespace
