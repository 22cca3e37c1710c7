' Holds one SubTipoRem catalog row as plain public properties with no logic. FieldName gives the
' field name string for each property, and the pairing between property and constant relies only
' on matching member names.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {SubTipoRem_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_SubTipoRem_Info
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			''' <summary>
			''' Id maps to NUM_DOC, not ID.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class
	End Class
End Namespace
