' Holds one registration catalog entry: a key, its description and the dates it is valid between,
' with FieldName giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_RegistroISTMO_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        Public Property InicioVigencia As Date
        ''' <summary>
        ''' An unset end date is Date.MinValue, because Date cannot be Nothing.
        ''' </summary>
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with NUM_DOC rather than a name built from "Id".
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
