' Holds one catalog entry for a product or service code: description, similar words, a
' hazardous-material text and a validity window. It also carries a typed hazard status. FieldName
' pairs each property with an upper-case name string.
Namespace EntityObjects.Catalogos
    Public Class CLS_ClaveProdServCP_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        Public Property PalabrasSimilares As String
        ''' <summary>
        ''' MaterialPeligroso keeps the raw text, while Peligroso below holds the same kind of
        ''' information as an enum value.
        ''' </summary>
        Public Property MaterialPeligroso As String
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime
        ''' <summary>
        ''' An enum property that has not been set holds the enum's zero value.
        ''' </summary>
        Public Property Peligroso As CartaPorteCore.General.CLS_Enumeradores.eEstatusPeligroso
        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion = "DESCRIPCION"
            Public Const PalabrasSimilares = "PALABRAS_SIMILARES"
            Public Const MaterialPeligroso = "MATERIAL_PELIGROSO"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
            ''' <summary>
            ''' PELIGROSO is the only name here whose property is not a String or a DateTime.
            ''' </summary>
            Public Const Peligroso = "PELIGROSO"
        End Class

    End Class

End Namespace
