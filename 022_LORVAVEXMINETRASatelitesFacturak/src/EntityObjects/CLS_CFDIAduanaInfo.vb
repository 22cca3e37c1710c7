' Holds one customs office key and description, plus FieldName constants naming the columns.
Namespace EntityObjects
Public Class CLS_CFDIAduanaInfo
	Public Property Clave As String
	Public Property Descripcion As String

	Public Class FieldName
		Public Const Clave As String = "Clave"
		Public Const Descripcion As String = "Descripcion"
	End Class
End Class
End Namespace
