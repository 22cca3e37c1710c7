' Holds one time-zone row as an identifier and a zone name, with FieldName constants for the
' columns.
Namespace EntityObjects
Public Class CLS_CFDIZonaHorariaInfo

	Public Property Identificador As String


	Public Property ZonaHoraria As String

	Public Class FieldName
		Public Const Identificador As String = "Identificador"
		Public Const ZonaHoraria As String = "ZonaHoraria"
	End Class

End Class
End Namespace
