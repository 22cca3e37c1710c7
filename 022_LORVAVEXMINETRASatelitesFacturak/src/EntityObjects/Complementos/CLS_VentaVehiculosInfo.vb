' Holds one vehicle-sale record as plain data: ClaveVehicular, NIV, three integer operation links,
' and AduanaNumero, AduanaFecha and Aduana. These match the same-named members of
' CLS_VehiculoUsadoInfo, but the class has no amounts or description, and its Version defaults to
' "1.1" instead of "1.0". Properties only read and write their fields, and the nested Fields class
' holds their keys.
Namespace EntityObjects.Complementos
Public Class CLS_VentaVehiculosInfo

#Region "Nested Types"
    Public Class Fields

        ''' <summary>
        ''' Keys whose names also appear in CLS_VehiculoUsadoInfo.Fields use the same strings, such
        ''' as "claveVehicular" and "aduanaFecha"; ID is again "NUM_DOC".
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const ClaveVehicular As String = "claveVehicular"
        Public Const NIV As String = "NIV"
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
    ''' Sets the declared defaults again: Version "1.1", empty strings, zero links, and Now for
    ''' AduanaFecha. A new object therefore carries its creation time, in local time, until a caller
    ''' sets the date.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._version = "1.1"
        Me._claveVehicular = String.Empty
        Me._niv = String.Empty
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

    ''' <summary>
    ''' Version is a plain string; setting it does not change which members this class has.
    ''' </summary>
    Private _version As String = "1.1"
    Public Property Version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value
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

    Private _niv As String = String.Empty
    Public Property NIV() As String
        Get
            Return Me._niv
        End Get
        Set(ByVal value As String)
            Me._niv = value
        End Set
    End Property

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
    ''' Defaults to Now rather than a fixed date, so two objects created at different moments have
    ''' different AduanaFecha values even if no caller touches the property.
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
