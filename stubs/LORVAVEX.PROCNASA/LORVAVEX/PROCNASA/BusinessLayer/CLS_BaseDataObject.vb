' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_BaseDataObject: its FieldValue (a named field's value and type).
Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_BaseDataObject
        Public Class FieldValue
            Public Property FieldName As String
            Public Property FieldValue As String
            Public Property FieldType As Type
        End Class
    End Class
End Namespace
