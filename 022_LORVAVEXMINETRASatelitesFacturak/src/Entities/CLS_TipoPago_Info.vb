' Holds one payment-type value and compares instances by it.
Namespace Entities
Public Class CLS_TipoPago_Info

    Public Const TipoPago As String = "TipoPago"

    Public Property TipoDePago() As String
    Public Function FindBy(TipoInfo As CLS_TipoPago_Info) As Boolean
        ' Throws if TipoInfo is Nothing; VB's = treats Nothing and an empty string as equal.
        Return TipoInfo.TipoDePago = TipoDePago
    End Function
End Class
End Namespace
