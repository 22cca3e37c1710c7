' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit: the projects a
' user (by initials) may enter, as DbMinetra records them when the user is imported (table IMPORTACIONES, CONFIG_CORP).
Namespace LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
    Public Class CLS_ProjectPermit
        ''' <summary>PROJECT_ID and LICENSE_SERIAL of each project of the user; empty while DbMinetra holds no import record.</summary>
        Public Function GetProjectPermitions(initials As String) As DataTable
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
            If Not TableExists("IMPORTACIONES", cs) Then Return New DataTable
            Return Table("select distinct PROJECT_ID, LICENSE_SERIAL from IMPORTACIONES where INICPW = @p0", cs, initials)
        End Function
    End Class
End Namespace
