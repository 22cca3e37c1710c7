' Holds one transfer-reason code with its description, and FieldName gives the column names as
' constants.
Namespace EntityObjects
Public Class CLS_CCEMotivoTrasladoInfo

	Public Property MotivoTraslado As String


	Public Property Descripcion As String


	Public Class FieldName
		Public Const MotivoTraslado As String = "MotivoTraslado"
		Public Const Descripcion As String = "Descripcion"
	End Class


End Class
End Namespace
