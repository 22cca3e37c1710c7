' Bundles five text values in read-write properties over private fields, with no logic beyond
' storing and returning what was assigned. Unset members read as Nothing, and empty strings are
' kept as empty. FieldName supplies one constant per property whose text equals that property's
' name.
Namespace EntityObjects
Public Class CLS_CFDIFormaPagoInfo

    Private _Clave As String
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String rather than a Boolean, so whatever text it receives is kept unchanged and
    ''' nothing here converts it.
    ''' </summary>
    Private _Bancarizado As String
    Public Property Bancarizado() As String
        Get
            Return _Bancarizado
        End Get
        Set(ByVal value As String)
            _Bancarizado = value
        End Set
    End Property

    ''' <summary>
    ''' The pattern is only held as text; this class never matches it against an account number.
    ''' </summary>
    Private _PatronCuentaOrdenante As String
    Public Property PatronCuentaOrdenante() As String
        Get
            Return _PatronCuentaOrdenante
        End Get
        Set(ByVal value As String)
            _PatronCuentaOrdenante = value
        End Set
    End Property

    Private _PatronCuentaBeneficiaria As String
    Public Property PatronCuentaBeneficiaria() As String
        Get
            Return _PatronCuentaBeneficiaria
        End Get
        Set(ByVal value As String)
            _PatronCuentaBeneficiaria = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"
        Public Const Bancarizado = "Bancarizado"
        Public Const PatronCuentaOrdenante = "PatronCuentaOrdenante"
        Public Const PatronCuentaBeneficiaria = "PatronCuentaBeneficiaria"
    End Class
End Class
End Namespace
