' Holds one customs regime catalog entry: a key, its description, an import/export value and
' validity dates, with FieldName giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_RegimenAduanero_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' ImpoExpo is a plain string; nothing here limits it to particular values.
        ''' </summary>
        Public Property ImpoExpo As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with NUM_DOC, and ImpoExpo pairs with IMPOEXPO, written without an underscore,
        ''' unlike INICIO_VIGENCIA.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion As String = "DESCRIPCION"
            Public Const ImpoExpo As String = "IMPOEXPO"
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
#End Region

    End Class
End Namespace
