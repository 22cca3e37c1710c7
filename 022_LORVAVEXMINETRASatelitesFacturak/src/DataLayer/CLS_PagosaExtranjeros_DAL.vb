' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_PagosaExtranjeros_DAL
    Public Const BookName As String = "Retencion_PagosaExtranjeros"
End Class
End Namespace
