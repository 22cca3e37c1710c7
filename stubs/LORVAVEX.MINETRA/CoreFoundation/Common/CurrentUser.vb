' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): the login of the framework's current user (PROCNASA GLOBAL.gUsuario).
Namespace LORVAVEX.MINETRA.CoreFoundation.Common
    Friend Module CurrentUser
        Friend Function Login() As String
            Dim u = LORVAVEX.PROCNASA.GLOBAL.gUsuario
            Return If(u Is Nothing, "", u.Login)
        End Function
    End Module
End Namespace
