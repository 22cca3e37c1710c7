' Holds one colonia record with its name, postal code and settlement name. FieldName maps Id to
' NUM_DOC.
Namespace EntityObjects.Catalogos
Public Class CLS_Colonia_Info

    Public Property Id As Integer
    Public Property Colonia As String
    ''' <summary>
    ''' The postal code is kept as a String, so leading zeros are preserved.
    ''' </summary>
    Public Property CodigoPostal As String
    Public Property NombreAsentamiento As String

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"

        Public Const Colonia As String = "COLONIA"
        Public Const CodigoPostal As String = "CODIGO_POSTAL"
        Public Const NombreAsentamiento As String = "NOMBRE_ASENTAMIENTO"

    End Class

End Class
End Namespace
