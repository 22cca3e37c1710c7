Namespace EntityObjects.Catalogos
    ''' <summary>
    ''' Holds one TipoCarro catalog row with its Clave, type, Contenedor text, Descripcion and
    ''' validity dates. FieldName lists the matching columns, where Id comes from NUM_DOC.
    ''' </summary>
    Public Class CLS_TipoCarro_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' CLAVE
            Public Const Clave As String = "CLAVE"
            ' TIPO
            Public Const TipoCarro As String = "TIPO"
            ' CONTENEDOR
            Public Const Contenedor As String = "CONTENEDOR"
            ' DESCRIPCION
            Public Const Descripcion As String = "DESCRIPCION"
            ' INICIO_VIGENCIA
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            ' FIN_VIGENCIA
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
        Public Property Id As Integer
        Public Property Clave As String
        Public Property TipoCarro As String
        Public Property Contenedor As String
        Public Property Descripcion As String
        ''' <summary>
        ''' The validity dates are Date values, never Nothing; unset ones hold Date's default.
        ''' </summary>
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date
    End Class
End Namespace
