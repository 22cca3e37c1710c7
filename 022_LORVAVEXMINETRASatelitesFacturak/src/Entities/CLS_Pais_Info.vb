' Holds a code and description pair; FieldNames gives their stored field names, plus NUM_DOC for
' an Id with no property.
Namespace Entities

    Public Class CLS_Pais_Info
        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class
        Public Property Codigo As String
        Public Property Descripcion As String
    End Class

End Namespace
