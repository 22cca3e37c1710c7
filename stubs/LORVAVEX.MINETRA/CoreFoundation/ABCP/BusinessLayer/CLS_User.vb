' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_User: reads the users of the
' password database (PROCNASA CLS_USUARIO, table USUARIOS).
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.PROCNASA.Classes

Namespace LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
    Public Class CLS_User
        ''' <summary>The users for the lookups: id, login and name, by login.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim all = CLS_USUARIO.GetAllUsuario_(LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString)
            Dim t As New DataTable("USUARIOS")
            t.Columns.Add("id", GetType(Integer)) : t.Columns.Add("login", GetType(String)) : t.Columns.Add("nombre", GetType(String))
            For Each u In all.Rows.Cast(Of DataRow)().Select(Function(r) CLS_USUARIO.GetEntityObject(r)).OrderBy(Function(x) x.Login)
                t.Rows.Add(u.ID, u.Login, u.Nombre)
            Next
            Return t
        End Function

        ''' <summary>The user with these initials (INICPW), Nothing when there is none.</summary>
        Public Function GetUser(initials As String) As CLS_UserInfo
            Dim all = CLS_USUARIO.GetAllUsuario_(LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString)
            Dim u = all.Rows.Cast(Of DataRow)().Select(Function(r) CLS_USUARIO.GetEntityObject(r)).FirstOrDefault(Function(x) String.Equals(If(x.Iniciales, "").Trim(), If(initials, "").Trim(), StringComparison.OrdinalIgnoreCase))
            If u Is Nothing Then Return Nothing
            Return New CLS_UserInfo With {.Id = u.ID, .Login = u.Login, .Name = u.Nombre, .Initials = u.Iniciales, .Email = u.Email, .Level = u.Puesto}
        End Function
    End Class
End Namespace
