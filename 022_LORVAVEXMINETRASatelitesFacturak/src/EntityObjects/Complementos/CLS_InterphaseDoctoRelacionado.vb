' One related-document row held as a flat record: a document identifier, series and folio,
' currency, exchange rate, payment method, installment number, previous balance, paid and
' remaining amounts, plus spare text and integer slots. All members are auto-properties with no
' logic. The nested Fields class supplies a column key for each property; each key equals its
' property name except ID, whose key is "NUM_DOC". The constructor assigns every property, so no
' string starts as Nothing.
Namespace EntityObjects.Complementos
Public Class CLS_InterphaseDoctoRelacionado

#Region "Fields"

  ''' <summary>
  ''' There is exactly one Const key per property. Name-based mapping that relies on these keys
  ''' covers a new property only if a matching constant is added here.
  ''' </summary>
  Public Class Fields
    Public Const ID As String = "NUM_DOC"
    Public Const IdDocumento As String = "IdDocumento"
    Public Const Serie As String = "Serie"
    Public Const Folio As String = "Folio"
    Public Const MonedaDR As String = "MonedaDR"
    Public Const TipoCambioDR As String = "TipoCambioDR"
    Public Const MetodoDePagoDR As String = "MetodoDePagoDR"
    Public Const NumParcialidad As String = "NumParcialidad"
    Public Const ImpSaldoAnt As String = "ImpSaldoAnt"
    Public Const ImpPagado As String = "ImpPagado"
    Public Const ImpSaldoInsoluto As String = "ImpSaldoInsoluto"
    Public Const OperacionId As String = "OperacionId"
    Public Const IDEncabezado As String = "IDEncabezado"
    Public Const NoDeControl As String = "NoDeControl"
    Public Const Observaciones As String = "Observaciones"
    Public Const Observaciones2 As String = "Observaciones2"
    Public Const Observaciones3 As String = "Observaciones3"
    Public Const Observaciones4 As String = "Observaciones4"
    Public Const Observaciones5 As String = "Observaciones5"
    Public Const Observaciones6 As String = "Observaciones6"
    Public Const Observaciones7 As String = "Observaciones7"
    Public Const Observaciones8 As String = "Observaciones8"
    Public Const Observaciones9 As String = "Observaciones9"
    Public Const Observaciones10 As String = "Observaciones10"
    Public Const Extranumerico As String = "Extranumerico"
    Public Const Extranumerico2 As String = "Extranumerico2"
    Public Const Extranumerico3 As String = "Extranumerico3"
    Public Const Extranumerico4 As String = "Extranumerico4"
    Public Const Extranumerico5 As String = "Extranumerico5"
    Public Const Extranumerico6 As String = "Extranumerico6"
    Public Const Extranumerico7 As String = "Extranumerico7"
    Public Const Extranumerico8 As String = "Extranumerico8"
    Public Const Extranumerico9 As String = "Extranumerico9"
    Public Const Extranumerico10 As String = "Extranumerico10"

    Sub New()
    End Sub
  End Class

#End Region

#Region "Properties"

  Public Property ID As Integer
  Public Property IdDocumento As String
  Public Property Serie As String
  Public Property Folio As String
  Public Property MonedaDR As String
  Public Property TipoCambioDR As String
  Public Property MetodoDePagoDR As String
  Public Property NumParcialidad As String
  ''' <summary>
  ''' Amounts are strings, and no arithmetic links them. For example, with ImpSaldoAnt "100.00" and
  ''' ImpPagado "40.00", ImpSaldoInsoluto stays "" until something sets it to "60.00".
  ''' </summary>
  Public Property ImpSaldoAnt As String
  Public Property ImpPagado As String
  Public Property ImpSaldoInsoluto As String
  Public Property OperacionId As Integer
  ''' <summary>
  ''' A bare integer reference to a header, defaulting to 0. No object link exists, so a header's
  ''' list and this number are not kept in step here.
  ''' </summary>
  Public Property IDEncabezado As Integer
  Public Property NoDeControl As String
  Public Property Observaciones As String
  Public Property Observaciones2 As String
  Public Property Observaciones3 As String
  Public Property Observaciones4 As String
  Public Property Observaciones5 As String
  Public Property Observaciones6 As String
  Public Property Observaciones7 As String
  Public Property Observaciones8 As String
  Public Property Observaciones9 As String
  Public Property Observaciones10 As String
  ''' <summary>
  ''' These slots are Integer, while CLS_Pago's are Decimal. A fractional value needs a conversion
  ''' to fit, and CInt rounds halves to the nearest even number: CInt(2.5) gives 2 and CInt(3.5)
  ''' gives 4.
  ''' </summary>
  Public Property Extranumerico As Integer
  Public Property Extranumerico2 As Integer
  Public Property Extranumerico3 As Integer
  Public Property Extranumerico4 As Integer
  Public Property Extranumerico5 As Integer
  Public Property Extranumerico6 As Integer
  Public Property Extranumerico7 As Integer
  Public Property Extranumerico8 As Integer
  Public Property Extranumerico9 As Integer
  Public Property Extranumerico10 As Integer

#End Region

#Region "Contructor"

  ''' <summary>
  ''' Assigns every property, even those already at their type default, so all strings start as ""
  ''' and all integers as 0.
  ''' </summary>
  Sub New()
    ID = 0
    IdDocumento = ""
    Serie = ""
    Folio = ""
    MonedaDR = ""
    TipoCambioDR = ""
    MetodoDePagoDR = ""
    NumParcialidad = ""
    ImpSaldoAnt = ""
    ImpPagado = ""
    ImpSaldoInsoluto = ""
    OperacionId = 0
    IDEncabezado = 0
    NoDeControl = ""
    Observaciones = ""
    Observaciones2 = ""
    Observaciones3 = ""
    Observaciones4 = ""
    Observaciones5 = ""
    Observaciones6 = ""
    Observaciones7 = ""
    Observaciones8 = ""
    Observaciones9 = ""
    Observaciones10 = ""
    Extranumerico = 0
    Extranumerico2 = 0
    Extranumerico3 = 0
    Extranumerico4 = 0
    Extranumerico5 = 0
    Extranumerico6 = 0
    Extranumerico7 = 0
    Extranumerico8 = 0
    Extranumerico9 = 0
    Extranumerico10 = 0
  End Sub

#End Region

End Class
End Namespace
