' Holds one municipality row keyed by municipality and state, with FieldName giving the matching
' column names.
Namespace EntityObjects
Public Class CLS_CCEMunicipioInfo

	Public Property Municipio As String


	Public Property Estado As String


	Public Property Descripcion As String

	Public Class FieldName
		Public Const Municipio As String = "Municipio"
		Public Const Estado As String = "Estado"
		Public Const Descripcion As String = "Descripcion"
	End Class

End Class
End Namespace
