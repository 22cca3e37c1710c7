' Pairs a series with an integrator key; FieldName gives the column names, with Id stored under
' NUM_DOC.
Namespace EntityObjects
    Public Class CLS_RelacionSerieIntegrador_Info
        Public Property Id As Integer
        Public Property Serie As String
        Public Property ClaveIntegrador As String

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Serie As String = "Serie"
            Public Const ClaveIntegrador As String = "ClaveIntegrador"
        End Class

    End Class
End Namespace
