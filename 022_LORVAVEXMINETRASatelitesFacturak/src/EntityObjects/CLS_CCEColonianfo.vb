' Holds one neighbourhood row by postal code, with FieldName giving the column name used to read
' each property.
Namespace EntityObjects
Public Class CLS_CCEColonianfo

	Public Property Colonia As String


	Public Property CodigoPostal As String


	Public Property NombreAsentamiento As String


	Public Class FieldName
		Public Const Colonia As String = "Colonia"
		Public Const CodigoPostal As String = "CodigoPostal"
		Public Const NombreAsentamiento As String = "NombreAsentamiento"
	End Class

End Class
End Namespace
