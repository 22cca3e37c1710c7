' Holds one STCC product key catalog entry with its description and validity dates. FieldName
' gives the upper-case field names and maps Id to NUM_DOC.
Namespace EntityObjects.Catalogos
Public Class CLS_ClaveProdSTCC_Info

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
