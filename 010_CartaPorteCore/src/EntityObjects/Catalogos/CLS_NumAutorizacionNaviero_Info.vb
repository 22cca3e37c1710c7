' Holds one row of the NumAutorizacionNaviero catalog: an Id, the number as text, and its two
' dates, plus a FieldName constant for each.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {NumAutorizacionNaviero_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_NumAutorizacionNaviero_Info
        Property Id As Int32
		''' <summary>
		''' NumeroAutorizacion is a String, so leading zeros or separators in a number survive
		''' unchanged.
		''' </summary>
		Property NumeroAutorizacion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const NumeroAutorizacion As String = "NUMERO_AUTORIZACION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
