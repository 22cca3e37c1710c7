' Links an RFC_Emisor and TipoDocumento to a Serie under an integer Id. FieldNames gives the
' matching name strings, pairing Id with "Num_Doc" and the others with their own names.
Namespace EntityObjects.Interfaces.Welrolor
    Public Class CLS_Tab_CIAXTIPO_WelrolorInfo
        Public Property Id As Integer
        Public Property RFC_Emisor As String
        Public Property TipoDocumento As String
        Public Property Serie As String

        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const RFC_Emisor As String = "RFC_Emisor"
            Public Const TipoDocumento As String = "TipoDocumento"
            Public Const Serie As String = "Serie"
        End Class

    End Class
End Namespace
