' The cancel forms of 017's CLS_ComprobanteCartaPorte_BAL (no SAT motive) that its CLS_InvoicesCartaPorte calls, on 010's class.
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteCartaPorte_BAL
        ''' <summary>017's cancel: the same flow as the motive form, with no motive and no substitution.</summary>
        Public Function CancelaComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
            Return CancelaComprobante(ComprobanteInfo, "", "", EsPago)
        End Function

        Public Function CancelaCFDIRetry(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
            Return CancelaCFDIRetry(ComprobanteInfo, "", "", EsPago)
        End Function
    End Class
End Namespace
