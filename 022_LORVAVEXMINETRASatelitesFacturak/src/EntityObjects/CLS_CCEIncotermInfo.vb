' Holds one Incoterm code with its description, plus FieldName constants for the column names.
Namespace EntityObjects
Public Class CLS_CCEIncotermInfo

	Public Property Incoterm As String


	Public Property Descripcion As String


	Public Class FieldName
		Public Const Incoterm As String = "Incoterm"
		Public Const Descripcion As String = "Descripcion"
	End Class

End Class
End Namespace
