Namespace EntityObjects
Public Class CLS_CFDIMetdoPagoInfo
	''' <summary>
	''' The empty parentheses make no difference; these are ordinary auto-properties.
	''' </summary>
	Public Property Clave() As String
	Public Property Descripcion() As String
	Public Class FieldName
		Public Const Clave As String = "Clave"
		Public Const Descripcion As String = "Descripcion"
	End Class
End Class
End Namespace
