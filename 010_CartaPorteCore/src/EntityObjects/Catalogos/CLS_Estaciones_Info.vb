' Holds one stations catalog row as auto-implemented public properties with no validation. Its
' nested FieldName constants name each field and are matched to the properties only by member
' name, so renaming one side leaves the other unchanged.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {Estaciones_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_Estaciones_Info
        Property Id As Int32
		Property Clave As String
		Property ClaveTransporte As String
		Property Descripcion As String
		Property Nacionalidad As String
		Property DesignadorIATA As String
		Property LineaFerrea As String
		''' <summary>
		''' Both dates are non-nullable DateTime, so an unassigned date reads as DateTime.MinValue,
		''' never Nothing, while the string properties above default to Nothing.
		''' </summary>
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const ClaveTransporte As String = "CLAVE_TRANSPORTE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const Nacionalidad As String = "NACIONALIDAD"
			Public Const DesignadorIATA As String = "DESIGNADOR_IATA"
			Public Const LineaFerrea As String = "LINEA_FERREA"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class
	End Class
End Namespace
