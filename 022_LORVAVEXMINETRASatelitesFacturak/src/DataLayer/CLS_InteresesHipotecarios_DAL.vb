' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_InteresesHipotecarios_DAL
    Public Const BookName As String = "Retencion_InteresesHipotecarios"
End Class
End Namespace
