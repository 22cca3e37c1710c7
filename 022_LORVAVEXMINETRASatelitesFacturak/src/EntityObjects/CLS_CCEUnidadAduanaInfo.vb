' Holds one customs unit code with its description, plus FieldName constants naming the columns.
Namespace EntityObjects
Public Class CLS_CCEUnidadAduanaInfo

	Public Property UnidadAduana As String
	Public Property Descripcion As String

	Public Class FieldName
		Public Const UnidadAduana As String = "UnidadAduana"
		Public Const Descripcion As String = "Descripcion"
	End Class
End Class
End Namespace
