' Holds up to five free-text observation fields tied to one UUID, with FieldName constants giving
' each column name; the key property Id maps to the column NUM_DOC.
Namespace Entity
Public Class CLS_gMaestraObservaciones_Info


    Public Property Id As Integer
    Public Property UUID As String
    ''' <summary>
    ''' Five fixed slots rather than a list, so a sixth note has no field.
    ''' </summary>
    Public Property Observaciones1 As String
    Public Property Observaciones2 As String
    Public Property Observaciones3 As String
    Public Property Observaciones4 As String
    Public Property Observaciones5 As String
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const UUID As String = "UUID"
        Public Const Observaciones1 As String = "Observaciones1"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const Observaciones3 As String = "Observaciones3"
        Public Const Observaciones4 As String = "Observaciones4"
        Public Const Observaciones5 As String = "Observaciones5"
    End Class

End Class
End Namespace
