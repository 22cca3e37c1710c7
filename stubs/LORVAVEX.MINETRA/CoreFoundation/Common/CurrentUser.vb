' Helper of the LORVAVEX.MINETRA stand-in (no framework type): the framework's current user (PROCNASA GLOBAL.gUsuario).
Namespace LORVAVEX.MINETRA.CoreFoundation.Common
    Public Module CurrentUser
        Friend Function Login() As String
            Dim u = LORVAVEX.PROCNASA.GLOBAL.gUsuario
            Return If(u Is Nothing, "", u.Login)
        End Function

        Friend Function Name() As String
            Return Login()
        End Function
    End Module
End Namespace
