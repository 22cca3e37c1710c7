' Holds one neighborhood record: its key, postal code and settlement name. Unlike the other
' catalog records here, it has no validity dates.
Namespace EntityObjects.Catalogos
    Public Class CLS_Colonia_Info
        Public Property Id As Integer
        Public Property Colonia As String
        ''' <summary>
        ''' A String keeps leading zeros in a postal code, which a numeric type would drop.
        ''' </summary>
        Public Property CodigoPostal As String
        Public Property NombreAsentamiento As String

        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Colonia = "COLONIA"
            Public Const CodigoPostal = "CODIGO_POSTAL"
            Public Const NombreAsentamiento = "NOMBRE_ASENTAMIENTO"
        End Class

    End Class
End Namespace
