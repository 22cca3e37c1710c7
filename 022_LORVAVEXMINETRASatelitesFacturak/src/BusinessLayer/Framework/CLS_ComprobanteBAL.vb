Namespace BusinessLayer.Framework
    ''' <summary>
    ''' The comprobantes' business class as the received-CFDI import names it
    ''' (BusinessLayer.Framework.CLS_ComprobanteBAL): the one BusinessLayer.CLS_ComprobanteBAL, which it inherits.
    ''' </summary>
    Public Class CLS_ComprobanteBAL
        Inherits BusinessLayer.CLS_ComprobanteBAL
    End Class
End Namespace
