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
	''' <summary>The same column names (and the book's key) under the names the catalogue DAL reads them by.</summary>
	Public Const DB_ID_KEY As String = "NUM_DOC", DB_CVE_KEY As String = FieldName.Clave, DB_DESC_KEY As String = FieldName.Descripcion
End Class
End Namespace
