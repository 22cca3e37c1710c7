' Holds one transport-part catalog row as plain public properties, and the nested FieldName class
' maps each property to its field name string.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {ParteTransporte_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_ParteTransporte_Info
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		''' <summary>
		''' FinVigencia is a non-nullable DateTime, so a row without an end date cannot hold Nothing
		''' and reads as DateTime.MinValue if the value is never set.
		''' </summary>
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
