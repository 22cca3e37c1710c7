' Holds one catalog record of eight values besides the id: a key, five free-text strings and two
' validity dates. Each value is paired with an upper-case name constant in the nested FieldName
' class.
Namespace EntityObjects.Catalogos
Public Class CLS_DerechosDePaso_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property DerechoPaso As String
    Public Property Entre As String
    Public Property Hasta As String
    Public Property OtorgaRecibe As String
    Public Property Concesionario As String
    ''' <summary>
    ''' Nothing here checks that FinVigencia follows InicioVigencia, so any ordering of the two
    ''' dates is left to callers.
    ''' </summary>
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "CLAVE"
        Public Const DerechoPaso As String = "DERECHO_PASO"
        Public Const Entre As String = "ENTRE"
        Public Const Hasta As String = "HASTA"
        Public Const OtorgaRecibe As String = "OTORGA_RECIBE"
        Public Const Concesionario As String = "CONCESIONARIO"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
    End Class
End Class
End Namespace
