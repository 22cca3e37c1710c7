' Holds one product or service key catalog entry with description, similar words,
' hazardous-material text and validity dates. It also stores the hazard status as an enum.
' FieldName maps each property to its upper-case field name.
Namespace EntityObjects.Catalogos
Public Class CLS_ClaveProdServCP_Info

    Public Property Id As Integer

    Public Property Clave As String
    Public Property Descripcion As String
    Public Property PalabrasSimilares As String
    Public Property MaterialPeligroso As String
    Public Property InicioVigencia As Date
    Public Property FinVigencia As Date
    ''' <summary>
    ''' The Global prefix makes the enum lookup start at the root namespace instead of inside
    ''' EntityObjects.Catalogos. This enum value maps to PELIGROSO, which is a separate field from
    ''' the MaterialPeligroso text.
    ''' </summary>
    Public Property Peligroso As Global.CartaPorteCore.General.CLS_Enumeradores.eEstatusPeligroso

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"

        Public Const Clave As String = "CLAVE"
        Public Const Descripcion As String = "DESCRIPCION"
        Public Const PalabrasSimilares As String = "PALABRAS_SIMILARES"
        Public Const MaterialPeligroso As String = "MATERIAL_PELIGROSO"
        Public Const InicioVigencia As String = "INICIO_VIGENCIA"
        Public Const FinVigencia As String = "FIN_VIGENCIA"
        Public Const Peligroso As String = "PELIGROSO"
    End Class

End Class
End Namespace
