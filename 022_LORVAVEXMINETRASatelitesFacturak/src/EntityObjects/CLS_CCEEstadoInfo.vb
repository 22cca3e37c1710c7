' Holds one state row with its key and country, and FieldName lists the matching column names as
' constants.
Namespace EntityObjects
Public Class CLS_CCEEstadoInfo

	Public Property Clave As String


	Public Property Pais As String


	Public Property NombreEstado As String


	Public Class FieldName
		Public Const Clave As String = "Clave"
		Public Const Pais As String = "Pais"
		Public Const NombreEstado As String = "NombreEstado"
	End Class

End Class
End Namespace
