' Holds one air transport code catalog entry: key, nationality, airline name, DesignadorOACI code
' and validity dates.
Namespace EntityObjects.Catalogos
Public Class CLS_CodigoTransporteAereo_Info

	Public Property Id As Integer

	Public Property Clave As String
	Public Property Nacionalidad As String
	Public Property NombreAerolinea As String
	Public Property DesignadorOACI As String
	Public Property InicioVigencia As Date
	Public Property FinVigencia As Date

	Public Class FieldName
		''' <summary>
		''' Id maps to NUM_DOC, as in the other catalog records. The remaining constants are their
		''' property names in upper case, with underscores between words.
		''' </summary>
		Public Const Id As String = "NUM_DOC"

		Public Const Clave As String = "CLAVE"
		Public Const Nacionalidad As String = "NACIONALIDAD"
		Public Const NombreAerolinea As String = "NOMBRE_AEROLINEA"
		Public Const DesignadorOACI As String = "DESIGNADOR_OACI"
		Public Const InicioVigencia As String = "INICIO_VIGENCIA"
		Public Const FinVigencia As String = "FIN_VIGENCIA"
	End Class

End Class
End Namespace
