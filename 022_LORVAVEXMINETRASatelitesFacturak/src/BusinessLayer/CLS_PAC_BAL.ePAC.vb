Namespace BusinessLayer
    Partial Public Class CLS_PAC_BAL
        ''' <summary>
        ''' The stamping provider the Facturak service assigns to an issuer RFC (CLS_FacturakServiceProxy.GetPACByRFC returns its
        ''' number as text; "-1" when none is assigned or the service can't be reached).
        ''' </summary>
        Public Enum ePAC
            Ninguno = -1
            SW = 0
            InvoiceOneV1 = 1
            DigiCFD = 2
            GECE = 3
            MasterDigital = 4
            TFactura = 5
            Finkok = 6
            Publiancy6 = 7
        End Enum
    End Class
End Namespace
