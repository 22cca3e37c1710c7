Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' The accounts payments are received in, as the payments complement uses them: the framework's
    ''' payment-account book (eFact_CuentaPago) with its default account and help table.
    ''' </summary>
    Public Class CLS_CuentaPagoBAL
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL
    End Class
End Namespace
