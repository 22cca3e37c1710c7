' Holds one sector catalog entry: a key, its description and its validity dates, with FieldName
' giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_SectorCOFEPRIS_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' Both validity bounds are non-nullable Date values, so unset ones hold Date.MinValue.
        ''' </summary>
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with NUM_DOC, not an ID-style name.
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
