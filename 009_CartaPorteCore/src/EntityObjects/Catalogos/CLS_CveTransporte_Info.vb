' Holds a plain catalog record with a key, a description and validity dates. The constructor sets
' nothing, so unset strings stay Nothing, Id stays 0, and both dates keep the Date default.
Namespace EntityObjects.Catalogos
Public Class CLS_CveTransporte_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "CLAVE"
        Public Const Descripcion As String = "DESCRIPCION"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
    End Class
End Class
End Namespace
