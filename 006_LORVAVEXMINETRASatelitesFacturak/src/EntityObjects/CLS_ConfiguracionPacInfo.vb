' Holds one record of PAC credentials and issuer settings: user, password, issuer RFC, name and
' email, a registration flag, a last-consult value, a code and a change date. FieldName gives each
' property's field name, and these names do not always match the property names.
Namespace EntityObjects
Public Class CLS_ConfiguracionPacInfo
    Public Property ID As Int32 = 0
    Public Property Usuario As String = ""
    Public Property Password As String = ""
    Public Property EmisorRfc As String = ""
    Public Property EmisorNombre As String = ""
    Public Property EmisorEmail As String = ""
    Public Property IsRegistered As Boolean = False
    ''' <summary>
    ''' Starts as Nothing, not "" like the strings above; Code also starts as Nothing and
    ''' FechaCambio as Date.MinValue.
    ''' </summary>
    Public Property LastConsultPen As String = Nothing
    Public Property Code As String
    Public Property FechaCambio As Date

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Usuario As String = "UsuarioPAC"
        Public Const Password As String = "PasswordPAC"
        Public Const EmisorRfc As String = "EmisorRfc"
        Public Const EmisorNombre As String = "EmisorNombre"
        Public Const EmisorEmail As String = "EmisorEmail"
        Public Const IsRegistered As String = "IsRegistered"
        Public Const LastConsultPen As String = "UltimaConsulta"
        Public Const Code As String = "Code"
        Public Const FechaCambio As String = "FHA_CAMBIO"
    End Class
End Class
End Namespace
