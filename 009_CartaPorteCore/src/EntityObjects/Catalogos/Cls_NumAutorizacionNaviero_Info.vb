' Holds one row of the naviero authorization-number catalog: an integer Id read from NUM_DOC, the
' number itself as text, and the dates bounding its validity.
Namespace EntityObjects.Catalogos
    Public Class CLS_NumAutorizacionNaviero_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' NUMERO_AUTORIZACION
            Public Const NumeroAutorizacion As String = "NUMERO_AUTORIZACION"
            ' INICIO_VIGENCIA
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            ' FIN_VIGENCIA
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
        Public Property Id As Integer
        Public Property NumeroAutorizacion As String
        ''' <summary>
        ''' Both validity dates are Date values, so a row without them holds Date's default rather
        ''' than Nothing.
        ''' </summary>
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date
    End Class
End Namespace
