' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): the login of the framework's current user (PROCNASA GLOBAL.gUsuario).
Namespace LORVAVEX.MINETRA.CoreFoundation.Common
    Friend Module CurrentUser
        Friend Function Login() As String
            Return ""
        End Function
    End Module
End Namespace
