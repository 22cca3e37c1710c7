' Holds only field-name strings for four settings (SQL server, database, user, password); the
' outer class has no other members.
Namespace EntityObjects.Interfaces
Public Class CLS_InterfazMsDynamicsGPInfo

    Public Class FieldName
        Public Const ServidorSql As String = "Servidorsql"
        Public Const BasedeDatos As String = "BasedeDatos"
        Public Const Usuario As String = "UsuarioSql"
        Public Const Contrasea As String = "Contrasea"
    End Class
End Class
End Namespace
