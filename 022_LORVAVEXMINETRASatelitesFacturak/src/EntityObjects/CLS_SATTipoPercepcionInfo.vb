' Holds one catalog entry with Clave, Descripcion and an AgrupadorSAT grouping string; FieldName
' provides a column-name constant for each, spelled as the property.
Namespace EntityObjects
Public Class CLS_SATTipoPercepcionInfo

#Region "Properties"
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property AgrupadorSAT As String
#End Region
#Region "FieldName"
    Public Class FieldName

        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const AgrupadorSAT As String = "AgrupadorSAT"

    End Class
#End Region

End Class
End Namespace
