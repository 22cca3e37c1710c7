' Holds one container catalog entry: a key, a type, a description and validity dates, with
' FieldName giving the field name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_Contenedor_Info
        Public Property Id As Integer
        Public Property Clave As String
        ''' <summary>
        ''' Tipo is a free string beside Clave; nothing here restricts its values.
        ''' </summary>
        Public Property Tipo As String
        Public Property Descripcion As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with NUM_DOC, and Tipo pairs with TIPO, the same upper-case pattern as the
        ''' other non-key fields.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Tipo As String = "TIPO"
            Public Const Descripcion As String = "DESCRIPCION"
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
#End Region

    End Class
End Namespace
