''' <summary>
''' Holds one tax line: an id, a tax name, a rate and an amount, each stored as given, with nothing
''' computing Importe from Tasa.
''' </summary>
Public Class CLS_ImpuestoInfo

#Region " Class Member Declarations "
    Private m_ID As Integer
    ''' <summary>
    ''' With no constructor, Impuesto starts as Nothing, while Id, Tasa and Importe start at 0.
    ''' </summary>
    Private _impuesto As String
    Private m_tasa As Decimal
    Private m_importe As Decimal
#End Region

#Region " Class Property Declarations "
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Public Property Impuesto() As String
        Get
            Return _impuesto
        End Get
        Set(ByVal Value As String)
            _impuesto = Value
        End Set
    End Property

    Public Property Tasa() As Decimal
        Get
            Return m_tasa
        End Get
        Set(ByVal Value As Decimal)
            m_tasa = Value
        End Set
    End Property

    Public Property Importe() As Decimal
        Get
            Return m_importe
        End Get
        Set(ByVal Value As Decimal)
            m_importe = Value
        End Set
    End Property
#End Region

End Class
