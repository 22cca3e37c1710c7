' Pairs a series with an integrator key; FieldName gives the string keys, with Id keyed as
' "NUM_DOC".
Namespace EntityObjects

    Public Class CLS_RelacionSerieIntegrador_Info

#Region "Propiedades"

        Public Property Id As Integer

        Public Property Serie As String

        Public Property ClaveIntegrador As String

#End Region

        Public Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const Serie As String = "Serie"
            Public Const ClaveIntegrador As String = "ClaveIntegrador"

        End Class

    End Class

End Namespace
