' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_EnajenaciondeAcciones_DAL
    Public Const BookName As String = "Retencion_EnajenacionAcciones"
End Class
End Namespace
