' Holds one parte transporte catalog row: an integer Id from NUM_DOC, a text Clave and
' Descripcion, and a validity window. FieldName keeps the column name for each property, all in
' upper case.
Namespace EntityObjects.Catalogos
    Public Class CLS_ParteTransporte_Info
        ' NUM_DOC
        Public Shadows Class FieldName

            Public Const Id As String = "NUM_DOC"
            ' CLAVE
            Public Const Clave As String = "CLAVE"
            ' DESCRIPCION
            Public Const Descripcion As String = "DESCRIPCION"
            ' INICIO_VIGENCIA
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            ' FIN_VIGENCIA
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Descripcion As String
        ''' <summary>
        ''' InicioVigencia and FinVigencia are non-nullable Date values, so a missing date shows up
        ''' as Date's default.
        ''' </summary>
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date
    End Class
End Namespace
