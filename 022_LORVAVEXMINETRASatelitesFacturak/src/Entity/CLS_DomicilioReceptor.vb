' Stores the Receptor party's address as ten string parts with simple accessors over private
' fields. A new instance starts with every part empty rather than Nothing, because the constructor
' assigns String.Empty to each. Keys in Fields carry a "Receptor" prefix, matching CLS_Receptor's
' "ReceptorCurp" and "ReceptorNumRegIdTrib", and FieldNames exposes them through overridable
' getters that return the constants. Apart from that prefix, the shape is the same as
' CLS_DomicilioEmisor; a part added to one is not added to the other automatically.
Namespace Entity
#Region "CLS_DomicilioReceptor"
Public Class CLS_DomicilioReceptor

#Region "Properties"
    ''' <summary>
    ''' Strings throughout, so a number such as "12-B" or a postal code "06700" is kept exactly; as
    ''' an Integer, 06700 would read back as 6700.
    ''' </summary>
    Private _Calle As String
    Private _NumeroExterior As String
    Private _NumeroInterior As String
    Private _Colonia As String
    Private _Localidad As String
    Private _Referencia As String
    Private _Municipio As String
    Private _Estado As String
    Private _Pais As String
    Private _CodigoPostal As String

    ''' <summary>
    ''' No setter here validates: Nothing, blank or overlong values are stored as passed, and only
    ''' the constructor's empty defaults guard against Nothing.
    ''' </summary>
    Public Property Calle() As String
        Get
            Return _Calle
        End Get
        Set(value As String)
            _Calle = value
        End Set
    End Property

    Public Property NumeroExterior() As String
        Get
            Return _NumeroExterior
        End Get
        Set(value As String)
            _NumeroExterior = value
        End Set
    End Property

    Public Property NumeroInterior() As String
        Get
            Return _NumeroInterior
        End Get
        Set(value As String)
            _NumeroInterior = value
        End Set
    End Property

    Public Property Colonia() As String
        Get
            Return _Colonia
        End Get
        Set(value As String)
            _Colonia = value
        End Set
    End Property

    Public Property Localidad() As String
        Get
            Return _Localidad
        End Get
        Set(value As String)
            _Localidad = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(value As String)
            _Referencia = value
        End Set
    End Property

    Public Property Municipio() As String
        Get
            Return _Municipio
        End Get
        Set(value As String)
            _Municipio = value
        End Set
    End Property

    ''' <summary>
    ''' Estado, like Municipio and Pais, is free text with no code lookup in this class.
    ''' </summary>
    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(value As String)
            _Estado = value
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return _Pais
        End Get
        Set(value As String)
            _Pais = value
        End Set
    End Property

    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(value As String)
            _CodigoPostal = value
        End Set
    End Property
#End Region

#Region "Nested Class"
    ''' <summary>
    ''' The prefix keeps these keys distinct from the Emisor address; Calle is "ReceptorCalle" here
    ''' and "EmisorCalle" in CLS_DomicilioEmisor.
    ''' </summary>
    Public Class Fields
        Public Const Calle As String = "ReceptorCalle"
        Public Const NumeroExterior As String = "ReceptorNumeroExterior"
        Public Const NumeroInterior As String = "ReceptorNumeroInterior"
        Public Const Colonia As String = "ReceptorColonia"
        Public Const Localidad As String = "ReceptorLocalidad"
        Public Const Referencia As String = "ReceptorReferencia"
        Public Const Municipio As String = "ReceptorMunicipio"
        Public Const Estado As String = "ReceptorEstado"
        Public Const Pais As String = "ReceptorPais"
        Public Const CodigoPostal As String = "ReceptorCodigoPostal"
        Public Sub New()
        End Sub
    End Class


    ''' <summary>
    ''' Each getter forwards to a Fields constant; overriding one in a subclass remaps a single part
    ''' without editing the constants.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Calle() As String
            Get
                Return Fields.Calle
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroExterior() As String
            Get
                Return Fields.NumeroExterior
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroInterior() As String
            Get
                Return Fields.NumeroInterior
            End Get
        End Property

        Public Overridable ReadOnly Property Colonia() As String
            Get
                Return Fields.Colonia
            End Get
        End Property

        Public Overridable ReadOnly Property Localidad() As String
            Get
                Return Fields.Localidad
            End Get
        End Property

        Public Overridable ReadOnly Property Referencia() As String
            Get
                Return Fields.Referencia
            End Get
        End Property

        Public Overridable ReadOnly Property Municipio() As String
            Get
                Return Fields.Municipio
            End Get
        End Property

        Public Overridable ReadOnly Property Estado() As String
            Get
                Return Fields.Estado
            End Get
        End Property
        Public Overridable ReadOnly Property Pais() As String
            Get
                Return Fields.Pais
            End Get
        End Property
        Public Overridable ReadOnly Property CodigoPostal() As String
            Get
                Return Fields.CodigoPostal
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Because this runs before any read, Colonia.Length is 0 on an untouched address instead of
    ''' throwing.
    ''' </summary>
    Public Sub New()
        _Calle = String.Empty
        _NumeroExterior = String.Empty
        _NumeroInterior = String.Empty
        _Colonia = String.Empty
        _Localidad = String.Empty
        _Referencia = String.Empty
        _Municipio = String.Empty
        _Estado = String.Empty
        _Pais = String.Empty
        _CodigoPostal = String.Empty
    End Sub


End Class
#End Region
End Namespace
