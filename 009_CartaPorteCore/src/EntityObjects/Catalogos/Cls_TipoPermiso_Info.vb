' Holds one TipoPermiso catalog row: an integer Id read from NUM_DOC, text Clave and Descripcion,
' a ClaveTransporte and validity dates. FieldName gives the matching column names.
Namespace EntityObjects.Catalogos
    Public Class CLS_TipoPermiso_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' CLAVE
            Public Const Clave As String = "CLAVE"
            ' DESCRIPCION
            Public Const Descripcion As String = "DESCRIPCION"
            ' CLAVE_TRANSPORTE
            Public Const ClaveTransporte As String = "CLAVE_TRANSPORTE"
            ' INICIO_VIGENCIA
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            ' FIN_VIGENCIA
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' ClaveTransporte is plain text from the CLAVE_TRANSPORTE column, with no check against
        ''' any transport catalog.
        ''' </summary>
        Public Property ClaveTransporte As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date
    End Class
End Namespace
