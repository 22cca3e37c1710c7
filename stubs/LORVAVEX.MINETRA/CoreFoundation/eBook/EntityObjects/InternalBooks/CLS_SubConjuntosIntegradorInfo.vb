' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubConjuntosIntegradorInfo
' (a subset an integrator lists).
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_SubConjuntosIntegradorInfo
        Public Property Id As Integer
        Public Property IntegradorId As Integer
        Public Property SubconjuntoId As Integer
        Public Property SubconjuntoName As String
    End Class
End Namespace
