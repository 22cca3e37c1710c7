' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_Premios_DAL
    Public Const BookName As String = "Retencion_Premios"
End Class
End Namespace
