' Holds the Emisor party's address as ten string parts, each a plain get/set over a private field.
' The constructor sets every part to String.Empty, so a new instance returns no Nothing until a
' caller assigns one. Fields names each part's key with an "Emisor" prefix, matching CLS_Emisor's
' "EmisorCurp", and FieldNames hands out those same constants through overridable getters. The
' layout mirrors CLS_DomicilioReceptor and differs only in that prefix.
Namespace Entity
#Region "CLS_DomicilioEmisor"
Public Class CLS_DomicilioEmisor

#Region "Properties"
    ''' <summary>
    ''' All parts are strings, numbers included, so a street number "12-B" or a postal code "01000"
    ''' keeps letters and leading zeros; as an Integer, 01000 would become 1000.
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
    ''' Setters store the value as given, with no trimming, length check or Nothing guard; the same
    ''' holds for every property in this region.
    ''' </summary>
    Public Property Calle() As String
        Get
            Return _Calle
        End Get
        Set(value As String)
            _Calle = value
        End Set
    End Property

    ''' <summary>
    ''' Exterior and interior numbers are separate parts; an address with no interior number keeps
    ''' NumeroInterior at its empty default.
    ''' </summary>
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

    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(value As String)
            _Estado = value
        End Set
    End Property

    ''' <summary>
    ''' Free text; nothing here checks it against a list of country codes.
    ''' </summary>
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

#Region "Clases Anidadas"
    ''' <summary>
    ''' Keys are prefixed, so Calle maps to "EmisorCalle" here and "ReceptorCalle" in
    ''' CLS_DomicilioReceptor, and the two address key sets never share a key.
    ''' </summary>
    Public Class Fields
        Public Const Calle As String = "EmisorCalle"
        Public Const NumeroExterior As String = "EmisorNumeroExterior"
        Public Const NumeroInterior As String = "EmisorNumeroInterior"
        Public Const Colonia As String = "EmisorColonia"
        Public Const Localidad As String = "EmisorLocalidad"
        Public Const Referencia As String = "EmisorReferencia"
        Public Const Municipio As String = "EmisorMunicipio"
        Public Const Estado As String = "EmisorEstado"
        Public Const Pais As String = "EmisorPais"
        Public Const CodigoPostal As String = "EmisorCodigoPostal"
        Public Sub New()
        End Sub
    End Class


    ''' <summary>
    ''' Getters only forward to Fields; a derived class can override one to map a part to a
    ''' different key while the constants stay unchanged.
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
    ''' Initializing every part prevents a NullReferenceException on calls like Calle.Trim() for an
    ''' address that was never filled in.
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
