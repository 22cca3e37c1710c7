' Holds a foreign-trade complement: scalar fields on the record itself, plus nested party objects
' (Emisor, Propietario, Receptor, Destinatario) and a list of Mercancias. Every property is a
' plain get/set over a private field, with no validation. The constructor fills every field, so a
' new instance has empty strings, zero or null numbers and fresh nested objects, and callers can
' reach Emisor.Domicilio without null checks. Fields holds each scalar's key once, and FieldNames'
' overridable getters return those same constants, so a key edited in Fields is seen through both.
Namespace Entity
#Region "CLS_ComercioExteriorInfo"
Public Class CLS_ComercioExteriorInfo

#Region "Properties"
    ''' <summary>
    ''' Set directly only by the constructor; elsewhere in the class they change only through the
    ''' property setters.
    ''' </summary>
    Private _ID As Integer
    Private _version As String
    Private _MotivoTraslado As String
    Private _TipoOperacion As String
    Private _ClaveDePedimento As String
    ''' <summary>
    ''' CertificadoOrigen and Subdivision are nullable, so an absent value (Nothing) stays distinct
    ''' from 0.
    ''' </summary>
    Private _CertificadoOrigen As Integer?
    Private _NumCertificadoOrigen As String
    Private _NumeroExportadorConfiable As String
    Private _Incoterm As String
    Private _Subdivision As Integer?
    Private _Observaciones As String
    ''' <summary>
    ''' TipoCambioUSD and TotalUSD are Decimal, which avoids binary floating-point rounding; neither
    ''' is derived from the other here.
    ''' </summary>
    Private _TipoCambioUSD As Decimal
    Private _TotalUSD As Decimal
    Private _Emisor As CLS_Emisor
    Private _Propietario As CLS_Propietario
    Private _Receptor As CLS_Receptor
    Private _Destinatario As CLS_Destinatario
    ''' <summary>
    ''' Created empty by the constructor; replaced wholesale only through the Mercancias setter.
    ''' </summary>
    Private _Mercancias As List(Of CLS_Mercancia)
    Private _OperacionId As Integer
    Private _OperacionBookId As Integer
    Private _OperacionGenericId As Integer


    ''' <summary>
    ''' Maps to Fields.ID; a new record carries 0 here.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as free text; no format is checked.
    ''' </summary>
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(value As String)
            _version = value
        End Set
    End Property

    Public Property MotivoTraslado() As String
        Get
            Return _MotivoTraslado
        End Get
        Set(value As String)
            _MotivoTraslado = value
        End Set
    End Property

    Public Property TipoOperacion() As String
        Get
            Return _TipoOperacion
        End Get
        Set(value As String)
            _TipoOperacion = value
        End Set
    End Property

    Public Property ClaveDePedimento() As String
        Get
            Return _ClaveDePedimento
        End Get
        Set(value As String)
            _ClaveDePedimento = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts Nothing. Read HasValue before Value, since Value on an empty Integer? throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Property CertificadoOrigen() As Integer?
        Get
            Return _CertificadoOrigen
        End Get
        Set(value As Integer?)
            _CertificadoOrigen = value
        End Set
    End Property

    Public Property NumCertificadoOrigen() As String
        Get
            Return _NumCertificadoOrigen
        End Get
        Set(value As String)
            _NumCertificadoOrigen = value
        End Set
    End Property

    Public Property NumeroExportadorConfiable() As String
        Get
            Return _NumeroExportadorConfiable
        End Get
        Set(value As String)
            _NumeroExportadorConfiable = value
        End Set
    End Property

    ''' <summary>
    ''' Free string, not checked against any list of codes.
    ''' </summary>
    Public Property Incoterm() As String
        Get
            Return _Incoterm
        End Get
        Set(value As String)
            _Incoterm = value
        End Set
    End Property

    Public Property Subdivision() As Integer?
        Get
            Return _Subdivision
        End Get
        Set(value As Integer?)
            _Subdivision = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return _Observaciones
        End Get
        Set(value As String)
            _Observaciones = value
        End Set
    End Property

    Public Property TipoCambioUSD() As Decimal
        Get
            Return _TipoCambioUSD
        End Get
        Set(value As Decimal)
            _TipoCambioUSD = value
        End Set
    End Property

    Public Property TotalUSD() As Decimal
        Get
            Return _TotalUSD
        End Get
        Set(value As Decimal)
            _TotalUSD = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores whatever it receives, including Nothing, which undoes the constructor's
    ''' non-null Emisor; the same holds for the Propietario, Receptor and Destinatario setters.
    ''' </summary>
    Public Property Emisor() As CLS_Emisor
        Get
            Return _Emisor
        End Get
        Set(ByVal value As CLS_Emisor)
            _Emisor = value
        End Set
    End Property

    Public Property Propietario() As CLS_Propietario
        Get
            Return _Propietario
        End Get
        Set(ByVal value As CLS_Propietario)
            _Propietario = value
        End Set
    End Property

    Public Property Receptor() As CLS_Receptor
        Get
            Return _Receptor
        End Get
        Set(ByVal value As CLS_Receptor)
            _Receptor = value
        End Set
    End Property

    Public Property Destinatario() As CLS_Destinatario
        Get
            Return _Destinatario
        End Get
        Set(ByVal value As CLS_Destinatario)
            _Destinatario = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the caller's list reference itself, so later changes to that list show up here and
    ''' the reverse.
    ''' </summary>
    Public Property Mercancias() As List(Of CLS_Mercancia)
        Get
            Return _Mercancias
        End Get
        Set(ByVal value As List(Of CLS_Mercancia))
            _Mercancias = value
        End Set
    End Property

    ''' <summary>
    ''' OperacionId, OperacionBookId and OperacionGenericId are independent integers defaulting to
    ''' 0; the class does not check them against each other.
    ''' </summary>
    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(value As Integer)
            _OperacionId = value
        End Set
    End Property

    Public Property OperacionBookId() As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(value As Integer)
            _OperacionBookId = value
        End Set
    End Property

    Public Property OperacionGenericId() As Integer
        Get
            Return _OperacionGenericId
        End Get
        Set(value As Integer)
            _OperacionGenericId = value
        End Set
    End Property

#End Region

#Region "Clases Anidadas"
    ''' <summary>
    ''' Scalar keys only: the nested parties and Mercancias have no entry here, and the party types
    ''' define their own prefixed keys. Id's key is written "NUM_DOC" here and "Num_Doc" in
    ''' CLS_AgrupacionesInfo, and any case-sensitive lookup treats these as different strings.
    ''' </summary>
    Public Class Fields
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
        Public Sub New()
        End Sub
    End Class


    ''' <summary>
    ''' Each getter returns the matching Fields constant, so overriding a getter changes the key
    ''' only for code that reads through that FieldNames instance.
    ''' </summary>
    Public Class FieldNames

        Public Overridable ReadOnly Property Id() As String
            Get
                Return Fields.ID
            End Get
        End Property

        Public Overridable ReadOnly Property Version() As String
            Get
                Return Fields.Version
            End Get
        End Property

        Public Overridable ReadOnly Property MotivoTraslado() As String
            Get
                Return Fields.MotivoTraslado
            End Get
        End Property

        Public Overridable ReadOnly Property TipoOperacion() As String
            Get
                Return Fields.TipoOperacion
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveDePedimento() As String
            Get
                Return Fields.ClaveDePedimento
            End Get
        End Property

        Public Overridable ReadOnly Property CertificadoOrigen() As String
            Get
                Return Fields.CertificadoOrigen
            End Get
        End Property

        Public Overridable ReadOnly Property NumCertificadoOrigen() As String
            Get
                Return Fields.NumCertificadoOrigen
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroExportadorConfiable() As String
            Get
                Return Fields.NumeroExportadorConfiable
            End Get
        End Property

        Public Overridable ReadOnly Property Incoterm() As String
            Get
                Return Fields.Incoterm
            End Get
        End Property

        Public Overridable ReadOnly Property Subdivision() As String
            Get
                Return Fields.Subdivision
            End Get
        End Property

        Public Overridable ReadOnly Property Observaciones() As String
            Get
                Return Fields.Observaciones
            End Get
        End Property

        Public Overridable ReadOnly Property TipoCambioUSD() As String
            Get
                Return Fields.TipoCambioUSD
            End Get
        End Property

        Public Overridable ReadOnly Property TotalUSD() As String
            Get
                Return Fields.TotalUSD
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return Fields.OperacionId
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionBookId() As String
            Get
                Return Fields.OperacionBookId
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionGenericId() As String
            Get
                Return Fields.OperacionGenericId
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' No field depends on another, so the order of these assignments does not matter.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        ' New records start at version "1.0" unless the caller overwrites Version.
        Me._version = "1.0"
        Me._MotivoTraslado = String.Empty
        Me._TipoOperacion = String.Empty
        Me._ClaveDePedimento = String.Empty
        ' Assigning Nothing to an Integer? leaves it without a value (HasValue is False), unlike
        ' the plain Integer fields.
        Me._CertificadoOrigen = Nothing
        Me._NumCertificadoOrigen = String.Empty
        Me._NumeroExportadorConfiable = String.Empty
        Me._Incoterm = String.Empty
        Me._Subdivision = Nothing
        Me._Observaciones = String.Empty
        ' Decimal is not nullable, so Nothing here stores 0D. An unassigned TipoCambioUSD reads as
        ' 0 and cannot be told apart from a real zero.
        Me._TipoCambioUSD = Nothing
        Me._TotalUSD = Nothing
        ' Creating each party here means chains like Receptor.Domicilio.Calle work on a new
        ' instance, because those constructors in turn fill their own strings with String.Empty.
        Me._Emisor = New CLS_Emisor
        Me._Propietario = New CLS_Propietario
        _Receptor = New CLS_Receptor
        Me._Destinatario = New CLS_Destinatario
        ' The list is empty rather than Nothing, so For Each over Mercancias runs zero times and
        ' Count is 0 on a new record.
        Me._Mercancias = New List(Of CLS_Mercancia)
        Me._OperacionId = 0
        Me._OperacionBookId = 0
        Me._OperacionGenericId = 0
    End Sub

End Class
#End Region
End Namespace
