''' <summary>
''' Only Factura is numbered; the rest follow as 2 to 8, so inserting a member shifts every
''' later value.
''' </summary>
Public Enum TipoOperacion
    Factura = 1
    NotaCredito
    NotaCargo
    Traslado
    Nomina
    Pago
    Retencion
    Anticipos
    ''' <summary>Sale notes (9): the series whose operation book opens in xFEC590010.</summary>
    Notas_de_Venta
End Enum
