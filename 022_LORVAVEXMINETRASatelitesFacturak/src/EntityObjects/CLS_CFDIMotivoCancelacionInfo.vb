' Holds one cancellation-reason row with a numeric Id, a key and a description.
Namespace EntityObjects
Public Class CLS_CFDIMotivoCancelacionInfo
    ''' <summary>
    ''' ID
    ''' </summary>
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String


    Public Class FieldNames
        ''' <summary>
        ''' Id is read from the NUM_DOC column, not from a column named Id.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
    End Class
End Class
End Namespace
