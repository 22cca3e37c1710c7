' Holds one catalog version record: catalog name, description, version, revision, publication date
' and validity window. Each property has an upper-case field name constant in FieldName.
Namespace EntityObjects.Catalogos
Public Class CLS_CartaPorteCatalogosVersiones_Info

	Public Property Id As Integer

	Public Property Catalogo As String
	Public Property Descripcion As String
	Public Property Version As String
	Public Property Revision As String
	Public Property FechaPublicacion As Date
	Public Property InicioVigencia As Date
	''' <summary>
	''' Date is a value type, so an end date that was never set holds Date's default value rather
	''' than Nothing.
	''' </summary>
	Public Property FinVigencia As Date

	Public Class FieldName
		Public Const Id As String = "NUM_DOC"

		Public Const Catalogo As String = "CATALOGO"
		Public Const Descripcion As String = "DESCRIPCION"
		Public Const Version As String = "VERSION"
		Public Const Revision As String = "REVISION"
		Public Const FechaPublicacion As String = "FECHA_PUBLICACION"
		Public Const InicioVigencia As String = "INICIO_VIGENCIA"
		Public Const FinVigencia As String = "FIN_VIGENCIA"
	End Class

End Class
End Namespace
