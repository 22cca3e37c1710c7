' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_Dividendos_DAL
    Public Const BookName As String = "Retencion_Dividendos"
End Class
End Namespace
