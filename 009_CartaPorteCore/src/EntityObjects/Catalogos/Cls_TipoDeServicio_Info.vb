' Holds one TipoDeServicio catalog row: integer Id from NUM_DOC, text Clave, Descripcion and
' Contenedor, plus validity dates. FieldName names the column behind each property.
Namespace EntityObjects.Catalogos
    Public Class CLS_TipoDeServicio_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' CLAVE
            Public Const Clave As String = "CLAVE"
            ' DESCRIPCION
            Public Const Descripcion As String = "DESCRIPCION"
            ' CONTENEDOR
            Public Const Contenedor As String = "CONTENEDOR"
            ' INICIO_VIGENCIA
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            ' FIN_VIGENCIA
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' Contenedor is kept as text, so any value the CONTENEDOR column holds passes through
        ''' without conversion.
        ''' </summary>
        Public Property Contenedor As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date
    End Class
End Namespace
