Namespace BusinessLayer.PAC
    ''' <summary>
    ''' The name the payment receipts reach the providers' service by (PAC.CLS_PAC_BAL): the one
    ''' BusinessLayer.CLS_PAC_BAL, whose shared members it inherits.
    ''' </summary>
    Public Class CLS_PAC_BAL
        Inherits BusinessLayer.CLS_PAC_BAL
    End Class
End Namespace
