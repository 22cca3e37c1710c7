' Holds one municipio catalog row as four properties, with FieldName giving the column name read
' for each. Id pairs with the NUM_DOC column, not a column named after the property.
Namespace EntityObjects.Catalogos
    Public Class CLS_Municipio_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' MUNICIPIO
            Public Const Municipio As String = "MUNICIPIO"
            ' ESTADO
            Public Const Estado As String = "ESTADO"
            ' DESCRIPCION
            Public Const Descripcion As String = "DESCRIPCION"
        End Class
        Public Property Id As Integer
        Public Property Municipio As String
        Public Property Estado As String
        Public Property Descripcion As String
    End Class
End Namespace
