''' <summary>
''' Explicit values 1 to 5 keep stored or cast integers stable; the value 0 matches no member.
''' </summary>
Public Enum TypeCFD
    Ingreso = 1
    Egreso = 2
    Traslado = 3
    Nomina = 4
    Pago = 5
End Enum
