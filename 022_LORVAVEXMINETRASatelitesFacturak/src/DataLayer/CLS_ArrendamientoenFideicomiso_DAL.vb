' Exposes a single constant: the book name for this retention complement.
Namespace DataLayer
Public Class CLS_ArrendamientoenFideicomiso_DAL
    Public Const BookName As String = "Retencion_ArrendamientoFideicomiso"
End Class
End Namespace
