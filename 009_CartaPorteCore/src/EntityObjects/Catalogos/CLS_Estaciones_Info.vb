' Holds one catalog record of an id, six text values and two validity dates as plain
' auto-properties with no logic. The nested FieldName class pairs each property with an
' upper-case, underscore-separated name string.
Namespace EntityObjects.Catalogos
Public Class CLS_Estaciones_Info
    Public Sub New()
    End Sub
    Public Property Id As Integer
    Public Property Clave As String
    Public Property ClaveTransporte As String
    Public Property Descripcion As String
    Public Property Nacionalidad As String
    Public Property DesignadorIATA As String
    Public Property LineaFerrea As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    Public Class FieldName
        ''' <summary>
        ''' As in every class here, Id maps to NUM_DOC rather than a name built from the property.
        ''' </summary>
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
