' Carries one configuration record as a plain property bag: Usuario, Password, EmisorRfc,
' EmisorNombre, EmisorEmail, an IsRegistered flag, LastConsultPen, Code and FechaCambio. The
' nested FieldName constants give the external key for each property, and several differ from the
' property name, so mapping code must go through FieldName. No setter validates or converts; each
' stores the value as given.
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace EntityObjects
Public Class CLS_ConfiguracionPacInfo

#Region "Constructors"

    ''' <summary>
    ''' Does nothing extra; the field initializers below supply the defaults: 0, empty strings,
    ''' False, and Nothing for LastConsultPen.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _Usuario As String = ""
    Public Property Usuario() As String
        Get
            Return Me._Usuario
        End Get
        Set(ByVal value As String)
            Me._Usuario = value
        End Set
    End Property

    Private _Password As String = ""
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            Me._Password = value
        End Set
    End Property

    Private _EmisorRfc As String = ""
    Public Property EmisorRfc() As String
        Get
            Return Me._EmisorRfc
        End Get
        Set(ByVal value As String)
            Me._EmisorRfc = value
        End Set
    End Property

    Private _EmisorNombre As String = ""
    Public Property EmisorNombre() As String
        Get
            Return Me._EmisorNombre
        End Get
        Set(ByVal value As String)
            Me._EmisorNombre = value
        End Set
    End Property

    Private _EmisorEmail As String = ""
    Public Property EmisorEmail() As String
        Get
            Return Me._EmisorEmail
        End Get
        Set(ByVal value As String)
            Me._EmisorEmail = value
        End Set
    End Property

    Private _IsRegistered As Boolean = False
    Public Property IsRegistered() As Boolean
        Get
            Return Me._IsRegistered
        End Get
        Set(ByVal value As Boolean)
            Me._IsRegistered = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, unlike the other string fields, which start empty, so readers must allow
    ''' a null until it is set.
    ''' </summary>
    Private _LastConsultPen As String = Nothing
    Public Property LastConsultPen() As String
        Get
            Return Me._LastConsultPen
        End Get
        Set(ByVal value As String)
            Me._LastConsultPen = value
        End Set
    End Property

    ''' <summary>
    ''' Code starts as Nothing and FechaCambio as the default Date value until assigned.
    ''' </summary>
    Public Property Code As String

    Public Property FechaCambio As Date

#End Region

    Public Class FieldName
        ''' <summary>
        ''' Id maps to NUM_DOC rather than "Id". Usuario, Password, LastConsultPen and FechaCambio
        ''' also use keys that differ from their property names; the other constants equal their
        ''' names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Usuario As String = "UsuarioPAC"
        Public Const Password As String = "PasswordPAC"
        Public Const EmisorRfc As String = "EmisorRfc"
        Public Const EmisorNombre As String = "EmisorNombre"
        Public Const EmisorEmail As String = "EmisorEmail"
        Public Const IsRegistered As String = "IsRegistered"
        Public Const LastConsultPen As String = "UltimaConsulta"
        Public Const Code As String = "Code"
        Public Const FechaCambio As String = "FHA_CAMBIO"
    End Class
End Class
End Namespace
