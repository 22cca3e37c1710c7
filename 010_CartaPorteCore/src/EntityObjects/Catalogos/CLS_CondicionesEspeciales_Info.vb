' Holds one catalog entry of special conditions: a key, its description and the dates it is valid
' from and to, with FieldName giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_CondicionesEspeciales_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' Date is a value type, so an entry whose start or end date was never set holds
        ''' Date.MinValue, not Nothing.
        ''' </summary>
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with the name NUM_DOC, not a name built from "Id"; the other constants follow
        ''' the upper-case form of their property.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion As String = "DESCRIPCION"
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
#End Region

    End Class
End Namespace
