''' <summary>
''' Holds one folio purchase line (purchase date, quantity as a Double, and a serial key), with
''' FieldNames giving the matching column names.
''' </summary>
Public Class CLS_FoliosControlDetalleInfo
    Public Property FechaCompra As Date
    Public Property Cantidad As Double
    Public Property SerialKeyDET As String
    Public Class FieldNames
        Public Const FechaCompra = "FechaCompra"
        Public Const Cantidad = "Cantidad"
        Public Const SerialKeyDET = "SerialKeyDET"
    End Class
End Class
