' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_PlanesDeRetiro_DAL
    Public Const BookName As String = "Retencion_PlanesDeRetiro"
End Class
End Namespace
