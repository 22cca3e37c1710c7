' Holds a catalog entry made of a key, a name and a classification, matches entries by key alone,
' and exposes the column name used for each property.
Namespace EntityObjects
Public Class CLS_AyudasGenerales_Info

#Region "Propiedades"
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Nombre As String
    Public Property Clasificacion As String
#End Region

#Region "Metodos"
    Public Function FindBy(AyudasGeneralesInfo As CLS_AyudasGenerales_Info) As Boolean

        ' Only Clave is compared, so entries with different Id, Nombre or Clasificacion still
        ' match when their keys are equal.
        Return (AyudasGeneralesInfo.Clave = Clave)

    End Function

#End Region

#Region "Enumeraciones"
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Clasificacion As String = "Clasificacion"
    End Class
#End Region

End Class
End Namespace
