' Represents the destination party with NumRegIdTrib, RFC, CURP, name and an address object.
' Fields gives each string its key with a "Destinatario" prefix, which keeps it distinct from
' other parties' keys such as "ReceptorCurp". FieldNames returns those constants through
' overridable getters. The constructor leaves no property Nothing.
Namespace Entity
#Region "CLS_Destinatario"
Public Class CLS_Destinatario

#Region "Properties"

    Private _NumRegIdTrib As String
    Private _Rfc As String
    Private _Curp As String
    Private _Nombre As String
    ''' <summary>
    ''' Domicilio has no key in Fields or FieldNames.
    ''' </summary>
    Private _Domicilio As CLS_DomicilioDestinatario

    Public Property NumRegIdTrib() As String
        Get
            Return _NumRegIdTrib
        End Get
        Set(value As String)
            _NumRegIdTrib = value
        End Set
    End Property

    Public Property Rfc() As String
        Get
            Return _Rfc
        End Get
        Set(value As String)
            _Rfc = value
        End Set
    End Property

    Public Property Curp() As String
        Get
            Return _Curp
        End Get
        Set(value As String)
            _Curp = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts Nothing and replaces the constructor-created instance; code reading
    ''' Domicilio's members would then throw.
    ''' </summary>
    Public Property Domicilio() As CLS_DomicilioDestinatario
        Get
            Return _Domicilio
        End Get
        Set(ByVal value As CLS_DomicilioDestinatario)
            _Domicilio = value
        End Set
    End Property
#End Region

#Region "Nested Class"
    ''' <summary>
    ''' Keys are prefixed: for example, Rfc maps to "DestinatarioRfc", not "Rfc".
    ''' </summary>
    Public Class Fields
        Public Const NumRegIdTrib As String = "DestinatarioNumRegIdTrib"
        Public Const Rfc As String = "DestinatarioRfc"
        Public Const Curp As String = "DestinatarioCurp"
        Public Const Nombre As String = "DestinatarioNombre"
        Public Sub New()
        End Sub
    End Class


    Public Class FieldNames
        Public Overridable ReadOnly Property NumRegIdTrib() As String
            Get
                Return Fields.NumRegIdTrib
            End Get
        End Property

        Public Overridable ReadOnly Property Rfc() As String
            Get
                Return Fields.Rfc
            End Get
        End Property

        Public Overridable ReadOnly Property Curp() As String
            Get
                Return Fields.Curp
            End Get
        End Property

        Public Overridable ReadOnly Property Nombre() As String
            Get
                Return Fields.Nombre
            End Get
        End Property
        Public Sub New()
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Empty strings instead of Nothing mean calls like Trim or Length work on a new instance
    ''' without a null check.
    ''' </summary>
    Public Sub New()
        _NumRegIdTrib = String.Empty
        _Rfc = String.Empty
        _Curp = String.Empty
        _Nombre = String.Empty
        _Domicilio = New CLS_DomicilioDestinatario
    End Sub
End Class
#End Region
End Namespace
