' Holds one catalog entry of four strings, Clave, Descripcion, Fisica and Moral; FieldName holds
' one column-name constant per property, each spelled exactly as the property.
Namespace EntityObjects
Public Class CLS_SATRegimenFiscalInfo

#Region "Properties"
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property Fisica As String
    Public Property Moral As String
#End Region
#Region "FieldName"
    Public Class FieldName

        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Fisica As String = "Fisica"
        Public Const Moral As String = "Moral"

    End Class
#End Region

End Class
End Namespace
