' Holds one hazardous-material catalog row as plain public properties, most of them strings stored
' as given with no parsing or validation. The nested FieldName class supplies the matching field
' name for each property, written in upper case with underscores between the words of the property
' name, apart from Id.
Imports System.Xml.Serialization
Imports MinetraCore
Imports CFDLib
Imports CartaPorteCore.Generales

Namespace EntityObjects.Catalogos
''' -----------------------------------------------------------------------------
	''' <summary>
	''' Clase para el control de la información de la entidad {MaterialPeligroso_Info}
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class CLS_MaterialPeligroso_Info
        Property Id As Int32
		Property Clave As String
		Property Descripcion As String
		Property ClaseDiv As String
		Property PeligroSecundario As String
		Property NombreTecnico As String
		Property GrupoEmbEnvONU As String
		Property DispEspec As String
		''' <summary>
		''' The two numbered variants are independent strings with separate field names, and nothing
		''' ties their values together.
		''' </summary>
		Property CantidadesLimitadasExceptuadas1 As String
		Property CantidadesLimitadasExceptuadas2 As String
		''' <summary>
		''' The EER_ and CPCPG_ prefixes appear in both the property name and the field name, which
		''' keeps the name-to-field pairing one-to-one.
		''' </summary>
		Property EER_Inst As String
		Property EER_DispEspec As String
		Property CPCPG_InstTransp As String
		Property CPCPG_DispEspec As String
		Property InicioVigencia As DateTime
		Property FinVigencia As DateTime

		Public Class FieldName
			''' <summary>
			''' Id is the one property whose field name does not follow the property name.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "CLAVE"
			Public Const Descripcion As String = "DESCRIPCION"
			Public Const ClaseDiv As String = "CLASE_DIV"
			Public Const PeligroSecundario As String = "PELIGRO_SECUNDARIO"
			Public Const NombreTecnico As String = "NOMBRE_TECNICO"
			Public Const GrupoEmbEnvONU As String = "GRUPO_EMB_ENV_ONU"
			Public Const DispEspec As String = "DISP_ESPEC"
			Public Const CantidadesLimitadasExceptuadas1 As String = "CANTIDADES_LIMITADAS_EXCEPTUADAS1"
			Public Const CantidadesLimitadasExceptuadas2 As String = "CANTIDADES_LIMITADAS_EXCEPTUADAS2"
			Public Const EER_Inst As String = "EER_INST"
			Public Const EER_DispEspec As String = "EER_DISP_ESPEC"
			Public Const CPCPG_InstTransp As String = "CPCPG_INST_TRANSP"
			Public Const CPCPG_DispEspec As String = "CPCPG_DISP_ESPEC"
			Public Const InicioVigencia As String = "INICIO_VIGENCIA"
			Public Const FinVigencia As String = "FIN_VIGENCIA"
		End Class
	End Class
End Namespace
