' Holds an Id and Descripcion pair; FieldName gives the key string used for each.
Namespace EntityObjects
Public Class CLS_Agrupaciones_Info

    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const Descripcion As String = "Descripcion"
    End Class

    Public Property Id As String

    Public Property Descripcion As String

End Class
End Namespace
