' Holds one traffic-type catalog row as plain public properties, and its FieldName constants name
' the field behind each property.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {TipoDeTrafico_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_TipoDeTrafico_Info
        ''' <summary>
        ''' Id is an Int32 that reads 0 until assigned, while the other members default to Nothing
        ''' or DateTime.MinValue.
        ''' </summary>
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class

	End Class

End Namespace
