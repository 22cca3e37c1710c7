' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_ImpRetenidos_DAL
    Public Const BookName As String = "Retencion_ImpRetenidos"
End Class
End Namespace
