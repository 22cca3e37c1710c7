' Pairs a CampoOrigen with a CampoDestino, adding TipoCampo and Parametro strings. All are
' auto-properties that start as Nothing and are stored unchecked.
Namespace EntityObjects
    Public Class CLS_FieldsImportDetail_Info
        Public Property CampoOrigen As String
        Public Property CampoDestino As String
        Public Property TipoCampo As String
        Public Property Parametro As String

        ''' <summary>
        ''' Each constant's string equals its property's name.
        ''' </summary>
        Public Class FieldNames
            Public Const CampoOrigen = "CampoOrigen"
            Public Const CampoDestino = "CampoDestino"
            Public Const TipoCampo = "TipoCampo"
            Public Const Parametro = "Parametro"
        End Class
    End Class
End Namespace
