' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_Intereses_DAL
    Public Const BookName As String = "Retencion_Intereses"
End Class
End Namespace
