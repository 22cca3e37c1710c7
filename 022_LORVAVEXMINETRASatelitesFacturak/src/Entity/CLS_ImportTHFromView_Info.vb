' Describes one comprobante as read from a view, with its header fields, payroll fields, amounts
' and the raw XML text, all as auto-properties with no logic. The nested FieldNames constants give
' the column name for each property, and the Vistas enum numbers the view a caller reads from.
Imports Microsoft.VisualBasic.FileIO

Namespace Entity
    Public Class CLS_ImportTHFromView_Info
        ''' <summary>
        ''' Members start at 1, so an unassigned Vistas variable holds 0, which matches no named
        ''' view.
        ''' </summary>
        Public Enum Vistas
            Emitidos = 1
            Recibidos = 2
            Recibos = 3
        End Enum

        Public Property Id As Integer
        Public Property VERSION As String
        Public Property TIPO_COMPROBANTE As String
        Public Property FACTURA As String
        Public Property SERIE As String
        Public Property UUID As String
        Public Property ORIGEN As String
        ''' <summary>
        ''' Both date properties default to Date.MinValue when never assigned, so an unset value
        ''' cannot be told apart from a real one here.
        ''' </summary>
        Public Property FECHA_TIMBRADO As Date
        Public Property NOMBRE_EMISOR As String
        Public Property NOMBRE_RECEPTOR As String
        Public Property RFC_EMISOR As String
        Public Property RFC_RECEPTOR As String
        Public Property FECHA_FACTURACION As Date
        Public Property FORMA_PAGO As String
        Public Property METODO_PAGO As String
        Public Property MONEDA As String
        ''' <summary>
        ''' TIPO_CAMBIO, SUBTOTAL, IVA and TOTAL are independent Doubles; TOTAL is stored as given
        ''' and is not recomputed from SUBTOTAL plus IVA here.
        ''' </summary>
        Public Property TIPO_CAMBIO As Double
        Public Property SUBTOTAL As Double
        Public Property IVA As Double
        Public Property TOTAL As Double
        ''' <summary>
        ''' Kept as an Integer rather than a Boolean, so it carries the source column's number
        ''' unchanged.
        ''' </summary>
        Public Property CANCELADO As Integer
        Public Property CLAVE_NOMINA As String
        Public Property TIPO_NOMINA As String
        Public Property PERIODICIDAD_PAGO As String
        Public Property PERIODICIDAD_NOMINA As String
        Public Property USO_CFDI As String
        ''' <summary>
        ''' XML_CADENA and XML_VALUE hold whole XML text as strings, so each instance can carry a
        ''' full document in memory.
        ''' </summary>
        Public Property XML_CADENA As String
        Public Property XML_VALUE As String
        Public Property APLICADO As Double

        Public Class FieldNames

            ''' <summary>
            ''' The key maps to Num_Doc with this casing, while the other entity classes use
            ''' NUM_DOC.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const VERSION As String = "VERSION"

            Public Const TIPO_COMPROBANTE As String = "TIPO_COMPROBANTE"

            Public Const FACTURA As String = "FACTURA"

            Public Const SERIE As String = "SERIE"

            Public Const UUID As String = "UUID"

            Public Const ORIGEN As String = "ORIGEN"

            Public Const FECHA_TIMBRADO As String = "FECHA_TIMBRADO"
            Public Const NOMBRE_EMISOR As String = "NOMBRE_EMISOR"
            Public Const NOMBRE_RECEPTOR As String = "NOMBRE_RECEPTOR"
            Public Const RFC_EMISOR As String = "RFC_EMISOR"
            Public Const RFC_RECEPTOR As String = "RFC_RECEPTOR"

            Public Const FECHA_FACTURACION As String = "FECHA_FACTURACION"

            Public Const FORMA_PAGO As String = "FORMA_PAGO"

            Public Const METODO_PAGO As String = "METODO_PAGO"

            Public Const MONEDA As String = "MONEDA"

            Public Const TIPO_CAMBIO As String = "TIPO_CAMBIO"

            Public Const SUBTOTAL As String = "SUBTOTAL"

            Public Const IVA As String = "IVA"

            Public Const TOTAL As String = "TOTAL"

            Public Const CANCELADO As String = "CANCELADO"

            Public Const CLAVE_NOMINA As String = "CLAVE_NOMINA"

            Public Const TIPO_NOMINA As String = "TIPO_NOMINA"

            Public Const PERIODICIDAD_PAGO As String = "PERIODICIDAD_PAGO"

            Public Const PERIODICIDAD_NOMINA As String = "PERIODICIDAD_NOMINA"

            Public Const USO_CFDI As String = "USO_CFDI"

            Public Const XML_CADENA As String = "XML_CADENA"

            Public Const XML_VALUE As String = "XML_VALUE"
            Public Const APLICADO As String = "APLICADO"
        End Class
    End Class
End Namespace
