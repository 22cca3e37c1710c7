' Holds the result of a CFDI status lookup: issuer and receiver RFC, total, UUID, status code,
' cancellability, state and cancellation status. All eight are string properties over private
' fields. Unlike the catalog classes, it has no FieldName constants.
Namespace EntityObjects
Public Class CLS_CfdiStatusInfo
    Private _RfcEmisor As String
    Private _RfcReceptor As String
    ''' <summary>
    ''' Total is stored as text. Any arithmetic or comparison with an amount needs parsing, and the
    ''' number format depends on the source.
    ''' </summary>
    Private _Total As String
    Private _UUID As String
    Private _CodigoEstatus As String
    ''' <summary>
    ''' EsCancelable is text, not Boolean. Checks must compare it against the exact string received.
    ''' </summary>
    Private _EsCancelable As String
    Private _Estado As String
    Private _EstatusCancelacion As String


    Public Property RfcEmisor() As String
        Get
            Return _RfcEmisor
        End Get
        Set(ByVal value As String)
            _RfcEmisor = value
        End Set
    End Property

    Public Property RfcReceptor() As String
        Get
            Return _RfcReceptor
        End Get
        Set(ByVal value As String)
            _RfcReceptor = value
        End Set
    End Property

    Public Property Total() As String
        Get
            Return _Total
        End Get
        Set(ByVal value As String)
            _Total = value
        End Set
    End Property

    Public Property UUID() As String
        Get
            Return _UUID
        End Get
        Set(ByVal value As String)
            _UUID = value
        End Set
    End Property

    Public Property CodigoEstatus() As String
        Get
            Return _CodigoEstatus
        End Get
        Set(ByVal value As String)
            _CodigoEstatus = value
        End Set
    End Property

    Public Property EsCancelable() As String
        Get
            Return _EsCancelable
        End Get
        Set(ByVal value As String)
            _EsCancelable = value
        End Set
    End Property

    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(ByVal value As String)
            _Estado = value
        End Set
    End Property

    Public Property EstatusCancelacion() As String
        Get
            Return _EstatusCancelacion
        End Get
        Set(ByVal value As String)
            _EstatusCancelacion = value
        End Set
    End Property


End Class
End Namespace
