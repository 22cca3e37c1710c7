' Holds one catalog record with an id, thirteen text values and two validity dates, as
' auto-properties with no behaviour. The nested FieldName class supplies the upper-case name
' string for each. Because every value is a loose String, nothing here enforces formats or
' required fields.
Namespace EntityObjects.Catalogos
Public Class CLS_MaterialPeligroso_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property ClaseDiv As String
    Public Property PeligroSecundario As String
    Public Property NombreTecnico As String
    Public Property GrupoEmbEnvONU As String
    Public Property DispEspec As String
    ''' <summary>
    ''' The 1 and 2 suffixes keep these as two separate values, each with its own FieldName constant
    ''' ending in the same digit.
    ''' </summary>
    Public Property CantidadesLimitadasExceptuadas1 As String
    Public Property CantidadesLimitadasExceptuadas2 As String
    ''' <summary>
    ''' Prefixed pairs such as EER_ and CPCPG_ map to names that keep the same prefix, with
    ''' underscores between words; for example, CPCPG_InstTransp becomes CPCPG_INST_TRANSP.
    ''' </summary>
    Public Property EER_Inst As String
    Public Property EER_DispEspec As String
    Public Property CPCPG_InstTransp As String
    Public Property CPCPG_DispEspec As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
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
