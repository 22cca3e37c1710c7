' Pairs a Clave with a TipoDocumento under an integer Id. FieldNames supplies the name strings,
' with Id mapped to "Num_Doc".
Namespace EntityObjects.Interfaces.Welrolor
    Public Class CLS_TipoDoc_WelrolorInfo
        Public Property Id As Integer
        Public Property Clave As String
        Public Property TipoDocumento As String

        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const TipoDocumento As String = "TipoDocumento"
        End Class

    End Class
End Namespace
