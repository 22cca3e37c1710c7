' Holds one transport-figure catalog row as plain public properties, with a nested FieldName class
' giving the field name string for each property.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {FiguraTransporte_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_FiguraTransporte_Info
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			''' <summary>
			''' Const values are substituted into callers at compile time, so changing one requires
			''' rebuilding any assembly that reads it.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
