' Holds one tax catalogue row: its key, its description and the Retencion, Traslado and
' LocalFederal values, all kept as strings.
Namespace EntityObjects
Public Class CLS_CFDIAImpuestoInfo

	Public Property Clave As String
	Public Property Descripcion As String
	Public Property Retencion As String
	Public Property Traslado As String
	Public Property LocalFederal As String

	''' <summary>
	''' Each constant matches its property name one for one.
	''' </summary>
	Public Class FieldName
		Public Const Clave As String = "Clave"
		Public Const Descripcion As String = "Descripcion"
		Public Const Retencion As String = "Retencion"
		Public Const Traslado As String = "Traslado"
		Public Const LocalFederal As String = "LocalFederal"
	End Class

End Class
End Namespace
