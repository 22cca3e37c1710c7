' Holds one catalog entry made of a code, its description and a validity window. FieldName pairs
' each property with its upper-case name string, with Id paired to NUM_DOC.
Namespace EntityObjects.Catalogos
    Public Class CLS_ClaveProdSTCC_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' Unset dates hold DateTime.MinValue, because DateTime cannot be Nothing.
        ''' </summary>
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
