' Holds one car-type catalog row as plain public properties, with FieldName constants naming the
' field behind each property.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {TipoCarro_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_TipoCarro_Info
        Property Id As Int32
		Property Clave As String
		Property TipoCarro As String
		''' <summary>
		''' Contenedor is plain text, and nothing here restricts its values.
		''' </summary>
		Property Contenedor As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			''' <summary>
			''' The TipoCarro property maps to TIPO, not TIPO_CARRO, so a lookup that builds field
			''' names from property names would miss it.
			''' </summary>
			Public Const TipoCarro As String = "TIPO"
			Public Const Contenedor As String = "CONTENEDOR"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
