' Holds one locality row keyed by locality and state, with FieldName giving the column name for
' each property.
Namespace EntityObjects
Public Class CLS_CCELocalidadInfo

	Public Property Localidad As String


	Public Property Estado As String


	Public Property Descripcion As String


	Public Class FieldName
		Public Const Localidad As String = "Localidad"
		Public Const Estado As String = "Estado"
		Public Const Descripcion As String = "Descripcion"
	End Class

End Class
End Namespace
