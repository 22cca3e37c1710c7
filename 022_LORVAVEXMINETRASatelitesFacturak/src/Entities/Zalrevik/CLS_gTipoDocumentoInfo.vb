' Holds a document type with a description and two free values. FieldName gives stored names, Id
' as NUM_DOC; properties value1 and value2 pair with constants Value1 and Value2.
Namespace Entities.Zalrevik
    Public Class CLS_gTipoDocumentoInfo

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const TypeDocument As String = "TypeDocument"
            Public Const Description As String = "Description"
            Public Const Value1 As String = "Value1"
            Public Const Value2 As String = "Value2"
        End Class

        Public Property Id As Integer
        Public Property TypeDocument As String
        Public Property Description As String
        Public Property value1 As String
        Public Property value2 As String

    End Class


End Namespace
