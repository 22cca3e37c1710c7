' Catalog entry with a key, name and classification, plus constants naming the data column each
' property is read from; Id comes from the Num_Doc column.
Namespace EntityObjects
Public Class CLS_AyudasGenerales_Info
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Clasificacion As String = "Clasificacion"
    End Class

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Nombre As String
    Public Property Clasificacion As String

    ''' <summary>
    ''' Compares Clave alone, so two entries with the same Clave match even when Id, Nombre or
    ''' Clasificacion differ.
    ''' </summary>
    Public Function FindBy(AyudasGeneralesInfo As CLS_AyudasGenerales_Info) As Boolean
        Return AyudasGeneralesInfo.Clave = Clave
    End Function
End Class
End Namespace
