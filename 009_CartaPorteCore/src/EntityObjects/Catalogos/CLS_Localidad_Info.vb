' Holds one catalog record keyed by id, with state, locality and description strings. Unlike the
' other records here, it has no validity dates.
Namespace EntityObjects.Catalogos
Public Class CLS_Localidad_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Estado As String
    Public Property Localidad As String
    Public Property Descripcion As String
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Estado As String = "ESTADO"
        Public Const Localidad As String = "LOCALIDAD"
        Public Const Descripcion As String = "DESCRIPCION"
    End Class
End Class
End Namespace
