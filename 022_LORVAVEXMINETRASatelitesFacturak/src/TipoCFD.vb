''' <summary>
''' Ids of the default operation types (book eFact_OperType), as CLS_TipoComprobanteBAL.GetTipoComprobante
''' takes them: 1 is FACTURAS.
''' </summary>
Public Enum TipoCFD
    fac_FACTURAS = 1
End Enum
