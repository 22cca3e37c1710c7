' Groups header values (ID, Producto and three book strings) with a Detalle list of
' CLS_FieldsImportDetail_Info entries. Detalle starts as Nothing, so a caller must assign a list
' before adding entries to it.
Namespace EntityObjects
    Public Class CLS_FieldsImport_Info
        Public Property ID As Integer
        Public Property Producto As String
        Public Property BookOrigen As String
        Public Property BookDestino As String
        Public Property BookDestinoInterno As String
        Public Property Detalle As List(Of CLS_FieldsImportDetail_Info)

        Public Class FieldNames
            ''' <summary>
            ''' ID pairs with "NUM_DOC". FieldNames has no entry for Detalle.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const Producto As String = "Producto"
            Public Const BookOrigen As String = "BookOrigen"
            Public Const BookDestino As String = "BookDestino"
            Public Const BookDestinoInterno As String = "BookDestinoInterno"
        End Class
    End Class
End Namespace
