''' <summary>
''' Enumerations the printed reports receive as parameters.
''' </summary>
Public Class CLS_Enumerations
    ''' <summary>
    ''' Direction of the comprobante for the report parameter @Direction: Sale is an issued one
    ''' (0, as CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas).
    ''' </summary>
    Public Enum Direction
        Sale = 0
    End Enum
End Class
