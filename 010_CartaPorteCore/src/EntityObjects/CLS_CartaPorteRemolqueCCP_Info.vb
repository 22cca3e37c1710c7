' Holds a trailer entry made of a subtype code, a plate and an integer container id. FieldName
' names each field and maps Id to NUM_DOC.
Namespace EntityObjects
Public Class CLS_CartaPorteRemolqueCCP_Info

    Public Property Id As Integer
    Public Property SubTipoRemCCP As String
    Public Property PlacaCCP As String
    Public Property IdContenedor As Integer

	Public Class FieldName
		Public Const Id As String = "NUM_DOC"

		Public Const SubTipoRemCCP As String = "SubTipoRemCCP"
		Public Const PlacaCCP As String = "PlacaCCP"
		Public Const IdContenedor As String = "IdContenedor"
	End Class
End Class
End Namespace
