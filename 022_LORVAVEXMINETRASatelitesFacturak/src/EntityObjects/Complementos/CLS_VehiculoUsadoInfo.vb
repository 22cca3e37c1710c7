' Holds one used-vehicle record as plain data. It has MontoAdquisicion, MontoEnajenacion and Valor
' as Decimals; ClaveVehicular, Marca, Tipo, Modelo, NumeroMotor, NumeroSerie and NIV as strings;
' three integer operation links; and AduanaNumero, AduanaFecha and Aduana. Properties only read
' and write their backing fields, and the nested Fields class maps each value to a string key. The
' constructor gives every field a default, so no string reads as Nothing and AduanaFecha holds the
' creation time until a caller sets it.
Namespace EntityObjects.Complementos
Public Class CLS_VehiculoUsadoInfo

#Region "Nested Types"
    Public Class Fields

        ''' <summary>
        ''' Most key values here are lower camel case ("montoAdquisicion", "marca") rather than the
        ''' property names. NoMotor and NoSerie map to "numeroMotor" and "numeroSerie", while the
        ''' properties are NumeroMotor and NumeroSerie. Look keys up through these constants, not by
        ''' property name.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const MontoAdquisicion As String = "montoAdquisicion"
        Public Const MontoEnajenacion As String = "montoEnajenacion"
        Public Const ClaveVehicular As String = "claveVehicular"
        Public Const Marca As String = "marca"
        Public Const Tipo As String = "tipo"
        Public Const Modelo As String = "modelo"
        Public Const NoMotor As String = "numeroMotor"
        Public Const NoSerie As String = "numeroSerie"
        Public Const NIV As String = "NIV"
        Public Const Valor As String = "valor"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionGenericId As String = "OperacionGenericId"
        Public Const AduanaNumero As String = "aduanaNumero"
        Public Const AduanaFecha As String = "aduanaFecha"
        Public Const Aduana As String = "aduana"
    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Decimals start at 0 and strings at String.Empty, repeating the declarations. AduanaFecha is
    ''' set to Now twice, once by its initializer and again here, so the stored value is the later
    ''' reading: the local time at construction.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._version = "1.0"
        Me._montoAdquisicion = 0
        Me._montoEnajenacion = 0
        Me._claveVehicular = String.Empty
        Me._marca = String.Empty
        Me._tipo = String.Empty
        Me._modelo = String.Empty
        Me._numeroMotor = String.Empty
        Me._numeroSerie = String.Empty
        Me._niv = String.Empty
        Me._valor = 0
        Me._OperacionId = 0
        Me._OperacionBookId = 0
        Me._OperacionGenericId = 0
        Me._aduanaNumero = String.Empty
        Me._aduanaFecha = Now
        Me._aduana = String.Empty
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _version As String = "1.0"
    Public Property Version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps amounts exact in base ten: 0.10 added ten times gives exactly 1.00, which
    ''' Double does not guarantee. Nothing here relates MontoAdquisicion, MontoEnajenacion and Valor
    ''' to each other.
    ''' </summary>
    Private _montoAdquisicion As Decimal = 0
    Public Property MontoAdquisicion() As Decimal
        Get
            Return Me._montoAdquisicion
        End Get
        Set(ByVal value As Decimal)
            Me._montoAdquisicion = value
        End Set
    End Property

    Private _montoEnajenacion As Decimal = 0
    Public Property MontoEnajenacion() As Decimal
        Get
            Return Me._montoEnajenacion
        End Get
        Set(ByVal value As Decimal)
            Me._montoEnajenacion = value
        End Set
    End Property

    Private _claveVehicular As String = String.Empty
    Public Property ClaveVehicular() As String
        Get
            Return Me._claveVehicular
        End Get
        Set(ByVal value As String)
            Me._claveVehicular = value
        End Set
    End Property

    Private _marca As String = String.Empty
    Public Property Marca() As String
        Get
            Return Me._marca
        End Get
        Set(ByVal value As String)
            Me._marca = value
        End Set
    End Property


    ''' <summary>
    ''' Tipo and Modelo are free text; nothing restricts their length or content.
    ''' </summary>
    Private _tipo As String = String.Empty
    Public Property Tipo() As String
        Get
            Return Me._tipo
        End Get
        Set(ByVal value As String)
            Me._tipo = value
        End Set
    End Property
    Private _modelo As String = String.Empty
    Public Property Modelo() As String
        Get
            Return Me._modelo
        End Get
        Set(ByVal value As String)
            Me._modelo = value
        End Set
    End Property
    Private _numeroMotor As String = String.Empty
    Public Property NumeroMotor() As String
        Get
            Return Me._numeroMotor
        End Get
        Set(ByVal value As String)
            Me._numeroMotor = value
        End Set
    End Property
    Private _numeroSerie As String = String.Empty
    Public Property NumeroSerie() As String
        Get
            Return Me._numeroSerie
        End Get
        Set(ByVal value As String)
            Me._numeroSerie = value
        End Set
    End Property
    ''' <summary>
    ''' NIV, NumeroSerie and NumeroMotor are separate strings. Nothing here copies one into another
    ''' or checks that they agree.
    ''' </summary>
    Private _niv As String = String.Empty
    Public Property NIV() As String
        Get
            Return Me._niv
        End Get
        Set(ByVal value As String)
            Me._niv = value
        End Set
    End Property
    Private _valor As Decimal = 0
    Public Property Valor() As Decimal
        Get
            Return Me._valor
        End Get
        Set(ByVal value As Decimal)
            Me._valor = value
        End Set
    End Property
    ''' <summary>
    ''' The three operation links each default to 0, as in the other entity classes in this
    ''' namespace.
    ''' </summary>
    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    Private _OperacionBookId As Integer = 0
    Public Property OperacionBookId() As Integer
        Get
            Return Me._OperacionBookId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionBookId = value
        End Set
    End Property

    Private _OperacionGenericId As Integer = 0
    Public Property OperacionGenericId() As Integer
        Get
            Return Me._OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionGenericId = value
        End Set
    End Property


    Private _aduanaNumero As String = String.Empty

    Public Property AduanaNumero() As String
        Get
            Return _aduanaNumero
        End Get
        Set(value As String)
            _aduanaNumero = value
        End Set
    End Property

    ''' <summary>
    ''' Because of this default, the property never reads as DateTime.MinValue, and this type has no
    ''' way to mark the date as not given. A caller that never assigns it reads the creation time.
    ''' </summary>
    Private _aduanaFecha As DateTime = Now

    Public Property AduanaFecha() As DateTime
        Get
            Return _aduanaFecha
        End Get
        Set(value As DateTime)
            _aduanaFecha = value
        End Set
    End Property

    ''' <summary>
    ''' Aduana and AduanaNumero are free text that default to String.Empty.
    ''' </summary>
    Private _aduana As String = String.Empty

    Public Property Aduana() As String
        Get
            Return _aduana
        End Get
        Set(value As String)
            _aduana = value
        End Set
    End Property


#End Region

End Class
End Namespace
