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
End Enum
