' Holds one catalog record with the same shape as the simpler records plus a Tipo string.
' Properties carry the values, and the nested FieldName constants carry the matching upper-case
' names.
Namespace EntityObjects.Catalogos
Public Class CLS_Contenedor_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Tipo As String
    Public Property Descripcion As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
        ''' <summary>
        ''' Id maps to NUM_DOC, so lookups from name to property cannot rely on the property name
        ''' itself.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "CLAVE"
        Public Const Tipo As String = "TIPO"
        Public Const Descripcion As String = "DESCRIPCION"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
    End Class
End Class
End Namespace
