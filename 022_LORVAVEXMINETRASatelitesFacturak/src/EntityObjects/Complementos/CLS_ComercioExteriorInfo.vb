' Holds a foreign-trade complement as plain mutable objects: a root CLS_ComercioExteriorInfo with
' scalar values, the nested CLS_Emisor, CLS_Propietario, CLS_Receptor and CLS_Destinatario
' objects, and a list of CLS_Mercancia items. Each property here is a bare getter and setter over
' a private field, with no validation, conversion or computed value. Whatever a caller assigns,
' including Nothing, is kept as is. The constructors supply the defaults, so a freshly built root
' already has non-Nothing children and an empty list ready to fill. Each class here carries a
' nested Fields class of string constants that name its values as keys for data access.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace EntityObjects.Complementos

    ''' <summary>
    ''' Root object of the complement. The constructor creates Emisor, Propietario, Receptor,
    ''' Destinatario and Mercancias, so they stay non-Nothing unless a caller assigns Nothing
    ''' through a setter.
    ''' </summary>
    Public Class CLS_ComercioExteriorInfo
        Private _ID As Integer
        Private _version As String
        Private _MotivoTraslado As String
        Private _TipoOperacion As String
        Private _ClaveDePedimento As String
        ''' <summary>
        ''' Nullable so that "no value" is distinct from 0. A new instance has HasValue False here,
        ''' while Id and the three operation ids start at 0.
        ''' </summary>
        Private _CertificadoOrigen As Nullable(Of Integer)
        Private _NumCertificadoOrigen As String
        Private _NumeroExportadorConfiable As String
        Private _Incoterm As String
        ''' <summary>
        ''' Like CertificadoOrigen, a new instance starts without a value rather than at 0.
        ''' </summary>
        Private _Subdivision As Nullable(Of Integer)
        Private _Observaciones As String
        ''' <summary>
        ''' TipoCambioUSD and TotalUSD are stored independently. Nothing in this class derives one
        ''' from the other or from the Mercancias, so adding or changing goods leaves TotalUSD as it
        ''' was.
        ''' </summary>
        Private _TipoCambioUSD As Decimal
        Private _TotalUSD As Decimal
        Private _Emisor As CLS_Emisor
        Private _Propietario As CLS_Propietario
        Private _Receptor As CLS_Receptor
        Private _Destinatario As CLS_Destinatario
        ''' <summary>
        ''' The getter returns this same list, not a copy, so items added through Mercancias.Add
        ''' remain in the object.
        ''' </summary>
        Private _Mercancias As List(Of CLS_Mercancia)
        ''' <summary>
        ''' Three separate integer ids, each 0 after construction and each with its own key in
        ''' Fields.
        ''' </summary>
        Private _OperacionId As Integer
        Private _OperacionBookId As Integer
        Private _OperacionGenericId As Integer


        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Version As String
            Set(ByVal value As String)
                _version = value
            End Set
            Get
                Return _version
            End Get
        End Property

        Public Property MotivoTraslado As String
            Set(ByVal value As String)
                _MotivoTraslado = value
            End Set
            Get
                Return _MotivoTraslado
            End Get
        End Property

        Public Property TipoOperacion As String
            Set(ByVal value As String)
                _TipoOperacion = value
            End Set
            Get
                Return _TipoOperacion
            End Get
        End Property

        Public Property ClaveDePedimento As String
            Set(ByVal value As String)
                _ClaveDePedimento = value
            End Set
            Get
                Return _ClaveDePedimento
            End Get
        End Property

        Public Property CertificadoOrigen As Nullable(Of Integer)
            Set(ByVal value As Nullable(Of Integer))
                _CertificadoOrigen = value
            End Set
            Get
                Return _CertificadoOrigen
            End Get
        End Property

        Public Property NumCertificadoOrigen As String
            Set(ByVal value As String)
                _NumCertificadoOrigen = value
            End Set
            Get
                Return _NumCertificadoOrigen
            End Get
        End Property

        Public Property NumeroExportadorConfiable As String
            Set(ByVal value As String)
                _NumeroExportadorConfiable = value
            End Set
            Get
                Return _NumeroExportadorConfiable
            End Get
        End Property

        Public Property Incoterm As String
            Set(ByVal value As String)
                _Incoterm = value
            End Set
            Get
                Return _Incoterm
            End Get
        End Property

        Public Property Subdivision As Nullable(Of Integer)
            Set(ByVal value As Nullable(Of Integer))
                _Subdivision = value
            End Set
            Get
                Return _Subdivision
            End Get
        End Property

        Public Property Observaciones As String
            Set(ByVal value As String)
                _Observaciones = value
            End Set
            Get
                Return _Observaciones
            End Get
        End Property

        Public Property TipoCambioUSD As Decimal
            Set(ByVal value As Decimal)
                _TipoCambioUSD = value
            End Set
            Get
                Return _TipoCambioUSD
            End Get
        End Property

        Public Property TotalUSD As Decimal
            Set(ByVal value As Decimal)
                _TotalUSD = value
            End Set
            Get
                Return _TotalUSD
            End Get
        End Property

        Public Property Emisor As CLS_Emisor
            Set(ByVal value As CLS_Emisor)
                _Emisor = value
            End Set
            Get
                Return _Emisor
            End Get
        End Property

        Public Property Propietario As CLS_Propietario
            Set(ByVal value As CLS_Propietario)
                _Propietario = value
            End Set
            Get
                Return _Propietario
            End Get
        End Property

        Public Property Receptor As CLS_Receptor
            Set(ByVal value As CLS_Receptor)
                _Receptor = value
            End Set
            Get
                Return _Receptor
            End Get
        End Property

        Public Property Destinatario As CLS_Destinatario
            Set(ByVal value As CLS_Destinatario)
                _Destinatario = value
            End Set
            Get
                Return _Destinatario
            End Get
        End Property

        ''' <summary>
        ''' The setter stores the reference it is given, so a list passed in is shared with the
        ''' caller. It also accepts Nothing, after which Mercancias.Add throws
        ''' NullReferenceException.
        ''' </summary>
        Public Property Mercancias As List(Of CLS_Mercancia)
            Set(ByVal value As List(Of CLS_Mercancia))
                _Mercancias = value
            End Set
            Get
                Return _Mercancias
            End Get
        End Property

        Public Property OperacionId As Integer
            Set(ByVal value As Integer)
                _OperacionId = value
            End Set
            Get
                Return _OperacionId
            End Get
        End Property

        Public Property OperacionBookId As Integer
            Set(ByVal value As Integer)
                _OperacionBookId = value
            End Set
            Get
                Return _OperacionBookId
            End Get
        End Property
        Public Property OperacionGenericId As Integer
            Set(ByVal value As Integer)
                _OperacionGenericId = value
            End Set
            Get
                Return _OperacionGenericId
            End Get
        End Property

        ''' <summary>
        ''' Sets every field to a known default: empty strings rather than Nothing, 0 for the
        ''' numbers, no value for the two nullable integers, and new empty child objects and list.
        ''' </summary>
        Public Sub New()
            _ID = 0
            ' Version is the only string with a non-empty default, "1.0".
            _version = "1.0"
            _MotivoTraslado = String.Empty
            _TipoOperacion = String.Empty
            _ClaveDePedimento = String.Empty
            _CertificadoOrigen = Nothing
            _NumCertificadoOrigen = String.Empty
            _NumeroExportadorConfiable = String.Empty
            _Incoterm = String.Empty
            _Subdivision = Nothing
            _Observaciones = String.Empty
            _TipoCambioUSD = 0D
            _TotalUSD = 0D
            ' The children are built here, so a caller can set, for example, Emisor.Curp on a new
            ' instance without creating Emisor first.
            _Emisor = New CLS_Emisor
            _Propietario = New CLS_Propietario
            _Receptor = New CLS_Receptor
            _Destinatario = New CLS_Destinatario
            _Mercancias = New List(Of CLS_Mercancia)
            _OperacionId = 0
            _OperacionBookId = 0
            _OperacionGenericId = 0
        End Sub

        ''' <summary>
        ''' Key names for the scalar values only. There is no key for the nested objects or for the
        ''' Mercancias list.
        ''' </summary>
        Public Class Fields
            ''' <summary>
            ''' The Id property maps to the key NUM_DOC, not "ID". Every other key here matches its
            ''' property name.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const MotivoTraslado As String = "MotivoTraslado"
            Public Const TipoOperacion As String = "TipoOperacion"
            Public Const ClaveDePedimento As String = "ClaveDePedimento"
            Public Const CertificadoOrigen As String = "CertificadoOrigen"
            Public Const NumCertificadoOrigen As String = "NumCertificadoOrigen"
            Public Const NumeroExportadorConfiable As String = "NumeroExportadorConfiable"
            Public Const Incoterm As String = "Incoterm"
            Public Const Subdivision As String = "Subdivision"
            Public Const Observaciones As String = "Observaciones"
            Public Const TipoCambioUSD As String = "TipoCambioUSD"
            Public Const TotalUSD As String = "TotalUSD"
            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionGenericId As String = "OperacionGenericId"
        End Class

    End Class

    ''' <summary>
    ''' Issuer data. The constructor creates an empty Domicilio, so the address can be filled in
    ''' directly through the property.
    ''' </summary>
    Public Class CLS_Emisor
        Private _Curp As String
        Private _Domicilio As CLS_Domicilio

        Public Property Curp As String
            Set(ByVal value As String)
                _Curp = value
            End Set
            Get
                Return _Curp
            End Get
        End Property
        Public Property Domicilio As CLS_Domicilio
            Set(ByVal value As CLS_Domicilio)
                _Domicilio = value
            End Set
            Get
                Return _Domicilio
            End Get
        End Property

        Public Sub New()
            _Curp = String.Empty
            _Domicilio = New CLS_Domicilio()
        End Sub

        Public Class Fields
            ''' <summary>
            ''' The key carries an Emisor prefix that the property name Curp does not.
            ''' </summary>
            Public Const Curp As String = "EmisorCurp"
        End Class
    End Class

    ''' <summary>
    ''' Owner data held as two strings, both empty after construction.
    ''' </summary>
    Public Class CLS_Propietario
        Private _NumRegIdTrib As String
        Private _ResidenciaFiscal As String

        Public Property NumRegIdTrib As String
            Set(ByVal value As String)
                _NumRegIdTrib = value
            End Set
            Get
                Return _NumRegIdTrib
            End Get
        End Property

        Public Property ResidenciaFiscal As String
            Set(ByVal value As String)
                _ResidenciaFiscal = value
            End Set
            Get
                Return _ResidenciaFiscal
            End Get
        End Property

        Public Sub New()
            _NumRegIdTrib = String.Empty
            _ResidenciaFiscal = String.Empty
        End Sub

        Public Class Fields
            ''' <summary>
            ''' Only NumRegIdTrib carries the Propietario prefix in its key; ResidenciaFiscal is
            ''' keyed by its bare name.
            ''' </summary>
            Public Const PropietarioNumRegIdTrib As String = "PropietarioNumRegIdTrib"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
        End Class
    End Class
End Namespace
