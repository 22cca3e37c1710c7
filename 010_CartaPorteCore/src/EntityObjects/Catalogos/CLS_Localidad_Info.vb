' Holds one Localidad catalog row as plain public properties, and FieldName pairs each property
' with its field name string through matching member names.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {Localidad_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_Localidad_Info
        ''' <summary>
        ''' Id reads 0 until assigned; Estado and Localidad are separate strings, and nothing here
        ''' checks one against the other.
        ''' </summary>
        Property Id As Int32
		Property Estado As String
		Property Localidad As String
		Property Descripcion As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Estado As String = "ESTADO"
			Public Const Localidad As String = "LOCALIDAD"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class
	End Class
End Namespace
