' Holds one cargo-type catalog entry: a code, its description and a validity window, with
' FieldName giving each field's upper-case name string.
Namespace EntityObjects.Catalogos
    Public Class CLS_ClaveTipoCarga_Info
        Public Property Id As Integer
        ''' <summary>
        ''' These two properties use upper-case names, while the constants for them in FieldName are
        ''' called Clave and Descripcion. Code that matches constants to properties by member name
        ''' must pair them by hand.
        ''' </summary>
        Public Property CLAVE_TIPO_CARGA As String
        Public Property DESCRIPCION As String
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime

        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Descripcion = "DESCRIPCION"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
        End Class

    End Class

End Namespace
