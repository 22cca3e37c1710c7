' Holds the amounts and notarial-instrument details of one operation, with DataBaseFieldName
' naming the column behind each property; it only stores values, so MontoOperacion, Subtotal and
' IVA are never checked against each other.
Namespace EntityObjects

  Public Class CLS_DatosOperaciones

    Public Sub New()

    End Sub

    Public Class DataBaseFieldName
      ''' <summary>
      ''' ID is loaded from "Num_Doc"; each other key is identical to its property name.
      ''' </summary>
      Public Const ID As String = "Num_Doc"
      Public Const NumInstrumentoNotarial As String = "NumInstrumentoNotarial"
      Public Const FechaInstNotarial As String = "FechaInstNotarial"
      Public Const MontoOperacion As String = "MontoOperacion"
      Public Const Subtotal As String = "Subtotal"
      Public Const IVA As String = "IVA"
    End Class

#Region "Propiedades"

    Private m_ID As Integer
    Public Property ID() As Integer
      Get
        Return m_ID
      End Get
      Set(ByVal value As Integer)
        m_ID = value
      End Set
    End Property

    ''' <summary>
    ''' The instrument number is an Integer, so a number outside the Int32 range or containing
    ''' non-digits cannot be kept.
    ''' </summary>
    Private m_NumInstrumentoNotarial As Integer
    Public Property NumInstrumentoNotarial() As Integer
      Get
        Return m_NumInstrumentoNotarial
      End Get
      Set(ByVal value As Integer)
        m_NumInstrumentoNotarial = value
      End Set
    End Property

    ''' <summary>
    ''' A Date defaults to Date.MinValue rather than Nothing, so an unset instrument date cannot be
    ''' detected with a null check.
    ''' </summary>
    Private m_FechaInstNotarial As Date
    Public Property FechaInstNotarial() As Date
      Get
        Return m_FechaInstNotarial
      End Get
      Set(ByVal value As Date)
        m_FechaInstNotarial = value
      End Set
    End Property

    Private m_MontoOperacion As Decimal
    Public Property MontoOperacion() As Decimal
      Get
        Return m_MontoOperacion
      End Get
      Set(ByVal value As Decimal)
        m_MontoOperacion = value
      End Set
    End Property

    Private m_Subtotal As Decimal
    Public Property Subtotal() As Decimal
      Get
        Return m_Subtotal
      End Get
      Set(ByVal value As Decimal)
        m_Subtotal = value
      End Set
    End Property

    Private m_IVA As Decimal
    Public Property IVA() As Decimal
      Get
        Return m_IVA
      End Get
      Set(ByVal value As Decimal)
        m_IVA = value
      End Set
    End Property


#End Region

  End Class
End Namespace
