' Holds one municipality catalog row as plain public properties, with FieldName constants giving
' the field name string for each property.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {Municipio_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_Municipio_Info
        Property Id As Int32
		''' <summary>
		''' Municipio and Estado are separate strings that this class neither combines nor checks,
		''' so any pairing happens in the code that fills it.
		''' </summary>
		Property Municipio As String
		Property Estado As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Municipio As String = "MUNICIPIO"
			Public Const Estado As String = "ESTADO"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
