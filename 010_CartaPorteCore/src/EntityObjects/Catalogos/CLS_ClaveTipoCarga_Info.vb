' Holds one cargo type key catalog entry with its description and validity dates. FieldName maps
' Id to NUM_DOC.
Namespace EntityObjects.Catalogos
Public Class CLS_ClaveTipoCarga_Info

    Public Property Id As Integer

    ''' <summary>
    ''' This property's field constant is FieldName.Clave, and DESCRIPCION pairs with
    ''' FieldName.Descripcion. The names don't match exactly.
    ''' </summary>
    Public Property CLAVE_TIPO_CARGA As String
    Public Property DESCRIPCION As String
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
