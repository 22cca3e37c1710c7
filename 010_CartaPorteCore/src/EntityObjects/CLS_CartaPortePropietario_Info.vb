' Adds book, operation, carta porte and comprobante ids to the inherited figure data, and
' FieldName extends the base field names with the matching constants. Clone makes a memberwise
' copy, then gives that copy its own cloned Domicilio, so the two objects don't share one address
' instance.
Namespace EntityObjects
Public Class CLS_CartaPortePropietario_Info
	Inherits CLS_TipoFigura_Info
	Implements ICloneable

	Public Property OperacionBookId As Integer
	Public Property OperacionId As Integer
	Public Property CartaPorteId As Integer
	Public Property ComprobanteId As Integer

	Public Class FieldName
		Inherits CLS_TipoFigura_Info.FieldName

		Public Const OperacionBookId As String = "OperacionBookId"
		Public Const OperacionId As String = "OperacionId"
		Public Const CartaPorteId As String = "CartaPorteId"
		Public Const ComprobanteId As String = "ComprobanteId"

	End Class

	Public Overrides Function Clone() As Object Implements ICloneable.Clone
		Dim propietario As CLS_CartaPortePropietario_Info = CType(Me.MemberwiseClone(), CLS_CartaPortePropietario_Info)

		' When there is no address, the copy keeps Nothing.
		If propietario.Domicilio IsNot Nothing Then
			propietario.Domicilio = CType(propietario.Domicilio.Clone(), CLS_Domicilio_Info)
		End If

		Return propietario
	End Function

End Class
End Namespace
