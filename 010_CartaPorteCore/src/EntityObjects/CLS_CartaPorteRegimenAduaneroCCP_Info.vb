' Holds one customs regime code, linked by integer ids to a book, operation, carta porte and
' comprobante. FieldName supplies the field name for each property.
Namespace EntityObjects
Public Class CLS_CartaPorteRegimenAduaneroCCP_Info

	Public Property Id As Integer
	Public Property OperacionBookId As Integer
	Public Property OperacionId As Integer
	Public Property CartaPorteId As Integer
	Public Property ComprobanteId As Integer

	Public Property RegimenAduanero As String

	Public Class FieldName
		''' <summary>
		''' Id maps to the NUM_DOC field, not to a field named Id.
		''' </summary>
		Public Const Id As String = "NUM_DOC"

		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const ComprobanteId As String = "ComprobanteId"

		Public Const RegimenAduanero As String = "RegimenAduanero"
	End Class

End Class
End Namespace
