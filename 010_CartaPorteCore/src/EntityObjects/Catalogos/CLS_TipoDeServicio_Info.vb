' Holds one service-type catalog row as plain public properties, with FieldName constants giving
' the field name string for each.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {TipoDeServicio_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_TipoDeServicio_Info
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		''' <summary>
		''' Contenedor here is a String that shares the field name CONTENEDOR with the car-type
		''' catalog, but the two classes are not linked in code.
		''' </summary>
		Property Contenedor As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const Contenedor As String = "CONTENEDOR"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
