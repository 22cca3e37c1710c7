' Stand-in's one account (appSettings Usuario, Contrasena of Pac.exe.config): every stamping call must bring it.
Imports System.Configuration

Public Module Account
    Public ReadOnly Property User As String = ConfigurationManager.AppSettings("Usuario")
    Public ReadOnly Property Password As String = ConfigurationManager.AppSettings("Contrasena")

    Public Sub Check(user_ As String, password_ As String)
        If user_ <> User OrElse password_ <> Password Then Throw New InvalidOperationException("Usuario o contraseña inválidos.")
    End Sub
End Module
