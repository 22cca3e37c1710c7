' Carries one record as twenty-nine mutable properties, each backed by a private field of the same
' name with a leading underscore, and a nested FieldNames class holding one column-name constant
' per property. Accessors only store and return values, so nothing here converts types, checks
' ranges or keeps amounts consistent with each other. Callers fill and read an instance by pairing
' each property with its FieldNames constant, and the Vistas enum gives three numbered choices.
Namespace Entity
Public Class CLS_ImportTHFromView_Info
    ''' <summary>
    ''' Until set, backing fields keep language defaults: 0 for Integer and Double, Nothing for
    ''' String, and Date.MinValue for the two Date fields, so an unfilled date cannot be told apart
    ''' from a stored Date.MinValue.
    ''' </summary>
    Private _Id As Integer
    Private _VERSION As String
    Private _TIPO_COMPROBANTE As String
    Private _FACTURA As String
    Private _SERIE As String
    Private _UUID As String
    Private _ORIGEN As String
    Private _FECHA_TIMBRADO As Date
    Private _NOMBRE_EMISOR As String
    Private _NOMBRE_RECEPTOR As String
    Private _RFC_EMISOR As String
    Private _RFC_RECEPTOR As String
    Private _FECHA_FACTURACION As Date
    Private _FORMA_PAGO As String
    Private _METODO_PAGO As String
    Private _MONEDA As String
    ''' <summary>
    ''' TIPO_CAMBIO, SUBTOTAL, IVA and TOTAL are Double, so they hold binary floating-point values,
    ''' and nothing here checks one amount against another.
    ''' </summary>
    Private _TIPO_CAMBIO As Double
    Private _SUBTOTAL As Double
    Private _IVA As Double
    Private _TOTAL As Double
    ''' <summary>
    ''' CANCELADO is an Integer rather than a Boolean, so any number is stored as given; callers
    ''' decide how each value is read.
    ''' </summary>
    Private _CANCELADO As Integer
    Private _CLAVE_NOMINA As String
    Private _TIPO_NOMINA As String
    Private _PERIODICIDAD_PAGO As String
    Private _PERIODICIDAD_NOMINA As String
    Private _USO_CFDI As String
    ''' <summary>
    ''' XML_CADENA and XML_VALUE are plain strings with no parsing or validation, so any text,
    ''' well-formed XML or not, is accepted unchanged.
    ''' </summary>
    Private _XML_CADENA As String
    Private _XML_VALUE As String
    ''' <summary>
    ''' APLICADO is a Double, unlike the Integer CANCELADO, so it can hold fractional values.
    ''' </summary>
    Private _APLICADO As Double
   
    ''' <summary>
    ''' Properties declared with no access modifier are Public by default in a VB class, so every
    ''' property here is readable and writable by any caller.
    ''' </summary>
    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Property VERSION() As String
        Get
            Return _VERSION
        End Get
        Set(ByVal value As String)
            _VERSION = value
        End Set
    End Property
    Property TIPO_COMPROBANTE() As String
        Get
            Return _TIPO_COMPROBANTE
        End Get
        Set(ByVal value As String)
            _TIPO_COMPROBANTE = value
        End Set
    End Property
    ''' <summary>
    ''' FACTURA and SERIE are separate strings; nothing here joins or formats them, so each keeps
    ''' exactly what the caller set.
    ''' </summary>
    Property FACTURA() As String
        Get
            Return _FACTURA
        End Get
        Set(ByVal value As String)
            _FACTURA = value
        End Set
    End Property
    Property SERIE() As String
        Get
            Return _SERIE
        End Get
        Set(ByVal value As String)
            _SERIE = value
        End Set
    End Property
    Property UUID() As String
        Get
            Return _UUID
        End Get
        Set(ByVal value As String)
            _UUID = value
        End Set
    End Property
    Property ORIGEN() As String
        Get
            Return _ORIGEN
        End Get
        Set(ByVal value As String)
            _ORIGEN = value
        End Set
    End Property
    Property FECHA_TIMBRADO() As Date
        Get
            Return _FECHA_TIMBRADO
        End Get
        Set(ByVal value As Date)
            _FECHA_TIMBRADO = value
        End Set
    End Property
    Property NOMBRE_EMISOR() As String
        Get
            Return _NOMBRE_EMISOR
        End Get
        Set(ByVal value As String)
            _NOMBRE_EMISOR = value
        End Set
    End Property
    Property NOMBRE_RECEPTOR() As String
        Get
            Return _NOMBRE_RECEPTOR
        End Get
        Set(ByVal value As String)
            _NOMBRE_RECEPTOR = value
        End Set
    End Property
    Property RFC_EMISOR() As String
        Get
            Return _RFC_EMISOR
        End Get
        Set(ByVal value As String)
            _RFC_EMISOR = value
        End Set
    End Property
    Property RFC_RECEPTOR() As String
        Get
            Return _RFC_RECEPTOR
        End Get
        Set(ByVal value As String)
            _RFC_RECEPTOR = value
        End Set
    End Property
    Property FECHA_FACTURACION() As Date
        Get
            Return _FECHA_FACTURACION
        End Get
        Set(ByVal value As Date)
            _FECHA_FACTURACION = value
        End Set
    End Property
    Property FORMA_PAGO() As String
        Get
            Return _FORMA_PAGO
        End Get
        Set(ByVal value As String)
            _FORMA_PAGO = value
        End Set
    End Property
    Property METODO_PAGO() As String
        Get
            Return _METODO_PAGO
        End Get
        Set(ByVal value As String)
            _METODO_PAGO = value
        End Set
    End Property
    Property MONEDA() As String
        Get
            Return _MONEDA
        End Get
        Set(ByVal value As String)
            _MONEDA = value
        End Set
    End Property
    Property TIPO_CAMBIO() As Double
        Get
            Return _TIPO_CAMBIO
        End Get
        Set(ByVal value As Double)
            _TIPO_CAMBIO = value
        End Set
    End Property
    Property SUBTOTAL() As Double
        Get
            Return _SUBTOTAL
        End Get
        Set(ByVal value As Double)
            _SUBTOTAL = value
        End Set
    End Property
    Property IVA() As Double
        Get
            Return _IVA
        End Get
        Set(ByVal value As Double)
            _IVA = value
        End Set
    End Property
    ''' <summary>
    ''' TOTAL is stored on its own; setting SUBTOTAL or IVA does not update it.
    ''' </summary>
    Property TOTAL() As Double
        Get
            Return _TOTAL
        End Get
        Set(ByVal value As Double)
            _TOTAL = value
        End Set
    End Property
    Property CANCELADO() As Integer
        Get
            Return _CANCELADO
        End Get
        Set(ByVal value As Integer)
            _CANCELADO = value
        End Set
    End Property
    Property CLAVE_NOMINA() As String
        Get
            Return _CLAVE_NOMINA
        End Get
        Set(ByVal value As String)
            _CLAVE_NOMINA = value
        End Set
    End Property
    Property TIPO_NOMINA() As String
        Get
            Return _TIPO_NOMINA
        End Get
        Set(ByVal value As String)
            _TIPO_NOMINA = value
        End Set
    End Property
    Property PERIODICIDAD_PAGO() As String
        Get
            Return _PERIODICIDAD_PAGO
        End Get
        Set(ByVal value As String)
            _PERIODICIDAD_PAGO = value
        End Set
    End Property
    Property PERIODICIDAD_NOMINA() As String
        Get
            Return _PERIODICIDAD_NOMINA
        End Get
        Set(ByVal value As String)
            _PERIODICIDAD_NOMINA = value
        End Set
    End Property
    Property USO_CFDI() As String
        Get
            Return _USO_CFDI
        End Get
        Set(ByVal value As String)
            _USO_CFDI = value
        End Set
    End Property
    Property XML_CADENA() As String
        Get
            Return _XML_CADENA
        End Get
        Set(ByVal value As String)
            _XML_CADENA = value
        End Set
    End Property
    Property XML_VALUE() As String
        Get
            Return _XML_VALUE
        End Get
        Set(ByVal value As String)
            _XML_VALUE = value
        End Set
    End Property
    Property APLICADO() As Double
        Get
            Return _APLICADO
        End Get
        Set(ByVal value As Double)
            _APLICADO = value
        End Set
    End Property
    ''' <summary>
    ''' Id maps to Num_Doc, not Id, and its casing differs from the NUM_DOC literal used by the
    ''' other entity classes, so an exact, case-sensitive string match would treat them as different
    ''' names.
    ''' </summary>
    Class FieldNames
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
    ''' <summary>
    ''' Values start at 1, so a Vistas variable left at its default of 0 matches none of the named
    ''' members; casting any other Integer to Vistas is also allowed and goes unchecked.
    ''' </summary>
    Enum Vistas
        Emitidos = 1
        Recibidos = 2
        Recibos = 3
    End Enum
End Class
End Namespace
