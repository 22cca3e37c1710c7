' Plain data holders for a set of payments: CLS_RecepcionPagosInfo carries a header with
' identifiers, a version string and a list of CLS_Pago entries. Each CLS_Pago carries the
' payment's details, lists of CLS_DoctoRelacionado and CLS_Impuestos, and spare text and numeric
' slots. Neither class computes, converts or validates anything; each property stores and returns
' exactly what it is given. Each class nests a Fields class of string constants that name its
' values, so code that reads or writes rows by column name can use these constants instead of
' literal strings. The only state the two classes share is the list reference a header hands out
' through Pagos.
Namespace EntityObjects.Complementos
Public Class CLS_RecepcionPagosInfo

#Region "Fields"

    ''' <summary>
    ''' Column-name keys for the header. The members are Const, so they are read through the type
    ''' and never need an instance, despite the public constructor. The key for Id is "NUM_DOC"
    ''' rather than the property's own name, while the other keys match their property names.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionGenericId As String = "OperacionGenericId"
        ''' <summary>
        ''' This key has no matching property on this class; the same name is used by
        ''' CLS_Pago.CuentaPago.
        ''' </summary>
        Public Const CuentaPago As String = "CuentaPago"

        Sub New()
        End Sub
    End Class

#End Region

#Region "Properties"

    ''' <summary>
    ''' Id starts at 0, as do the three operation identifiers below. Nothing here rejects zero or
    ''' negative values.
    ''' </summary>
    Dim _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' The version defaults to the text "1.0" and is kept as a string. The setter accepts Nothing
    ''' or "" without complaint.
    ''' </summary>
    Dim _version As String = "1.0"
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    ''' <summary>
    ''' The list is created with the object, so a new header always starts with an empty, non-null
    ''' Pagos. The getter returns that same instance, so calling Add on it changes this header
    ''' directly. The setter swaps the reference without copying and accepts Nothing, after which
    ''' Pagos returns Nothing.
    ''' </summary>
    Dim _Pagos As New List(Of CLS_Pago)
    Public Property Pagos() As List(Of CLS_Pago)
        Get
            Return _Pagos
        End Get
        Set(ByVal value As List(Of CLS_Pago))
            _Pagos = value
        End Set
    End Property

    ''' <summary>
    ''' The three operation identifiers are independent integers here; any relation between
    ''' OperacionId, OperacionBookId and OperacionGenericId is not enforced by this class.
    ''' </summary>
    Dim _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(ByVal value As Integer)
            _OperacionId = value
        End Set
    End Property

    Dim _OperacionBookId As Integer = 0
    Public Property OperacionBookId() As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(ByVal value As Integer)
            _OperacionBookId = value
        End Set
    End Property

    Dim _OperacionGenericId As Integer = 0
    Public Property OperacionGenericId() As Integer
        Get
            Return _OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            _OperacionGenericId = value
        End Set
    End Property

#End Region

#Region "Constructor"


    ''' <summary>
    ''' The body is empty because every default comes from the field initializers above, which run
    ''' before it.
    ''' </summary>
    Sub New()

    End Sub

#End Region

End Class
End Namespace


Namespace EntityObjects.Complementos
''' <summary>
''' One payment entry, the item type of CLS_RecepcionPagosInfo.Pagos. Dates, amounts and exchange
''' rates are held as strings, so nothing here parses or checks their format: a Monto of "abc" is
''' stored unchanged.
''' </summary>
Public Class CLS_Pago

#Region "Fields"

  ''' <summary>
  ''' Holds one key for every property except the Documentos and Impuestos lists. As in the header,
  ''' the key for Id is "NUM_DOC", and every other key matches its property name.
  ''' </summary>
  Public Class Fields
    Public Const ID As String = "NUM_DOC"
    Public Const CuentaPago As String = "CuentaPago"
    Public Const FechaPago As String = "FechaPago"
    Public Const FormaDePagoP As String = "FormaDePagoP"
    Public Const MonedaP As String = "MonedaP"
    Public Const TipoCambioP As String = "TipoCambioP"
    Public Const Monto As String = "Monto"
    Public Const NumOperacion As String = "NumOperacion"
    Public Const RfcEmisorCtaOrd As String = "RfcEmisorCtaOrd"
    Public Const NomBancoOrdExt As String = "NomBancoOrdExt"
    Public Const CtaOrdenante As String = "CtaOrdenante"
    Public Const RfcEmisorCtaBen As String = "RfcEmisorCtaBen"
    Public Const CtaBeneficiario As String = "CtaBeneficiario"
    Public Const TipoCadPago As String = "TipoCadPago"
    Public Const CertPago As String = "CertPago"
    Public Const CadPago As String = "CadPago"
    Public Const SelloPago As String = "SelloPago"

    Public Const OperacionId As String = "OperacionId"
    Public Const RFC As String = "RFC"
    Public Const IsGenerated As String = "IsGenerated"
    Public Const ComprobanteId As String = "ComprobanteId"
    Public Const ComprobanteBookId As String = "ComprobanteBookId"

    Public Const TotalPropina As String = "TotalPropina"
    Public Const GranTotalPago As String = "GranTotalPago"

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

    Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
    Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"

    Public Const IDCliente As String = "IDCliente"

    Sub New()
    End Sub
  End Class

#End Region

#Region "Properties"

  ''' <summary>
  ''' This field has no initializer; the constructor sets it to 0, which is also the Integer
  ''' default.
  ''' </summary>
  Dim _ID As Integer
  Public Property Id() As Integer
    Get
      Return _ID
    End Get
    Set(ByVal value As Integer)
      _ID = value
    End Set
  End Property

  ''' <summary>
  ''' An auto-implemented property, unlike its neighbours. The constructor sets it to "", so it does
  ''' not start as Nothing.
  ''' </summary>
  Public Property CuentaPago As String

#Region "Campos_Pagos"

  Dim _FechaPago As String
  Public Property FechaPago() As String
    Get
      Return _FechaPago
    End Get
    Set(ByVal value As String)
      _FechaPago = value
    End Set
  End Property

  Dim _FormaDePagoP As String
  Public Property FormaDePagoP() As String
    Get
      Return _FormaDePagoP
    End Get
    Set(ByVal value As String)
      _FormaDePagoP = value
    End Set
  End Property

  Dim _MonedaP As String
  Public Property MonedaP() As String
    Get
      Return _MonedaP
    End Get
    Set(ByVal value As String)
      _MonedaP = value
    End Set
  End Property

  ''' <summary>
  ''' Kept as text, so arithmetic on it needs an explicit conversion, and the result depends on the
  ''' culture used. For example, Decimal.Parse("17.50") gives 17.5 under a culture whose decimal
  ''' separator is a period, but not under one that uses a comma.
  ''' </summary>
  Dim _TipoCambioP As String
  Public Property TipoCambioP() As String
    Get
      Return _TipoCambioP
    End Get
    Set(ByVal value As String)
      _TipoCambioP = value
    End Set
  End Property

  ''' <summary>
  ''' Stored verbatim with no rounding: "1500.5" and "1500.50" stay different strings. The amount is
  ''' not checked against GranTotalPago or against the entries in Documentos.
  ''' </summary>
  Dim _Monto As String
  Public Property Monto() As String
    Get
      Return _Monto
    End Get
    Set(ByVal value As String)
      _Monto = value
    End Set
  End Property

  Dim _NumOperacion As String
  Public Property NumOperacion() As String
    Get
      Return _NumOperacion
    End Get
    Set(ByVal value As String)
      _NumOperacion = value
    End Set
  End Property

  Dim _RfcEmisorCtaOrd As String
  Public Property RfcEmisorCtaOrd() As String
    Get
      Return _RfcEmisorCtaOrd
    End Get
    Set(ByVal value As String)
      _RfcEmisorCtaOrd = value
    End Set
  End Property

  Dim _NomBancoOrdExt As String
  Public Property NomBancoOrdExt() As String
    Get
      Return _NomBancoOrdExt
    End Get
    Set(ByVal value As String)
      _NomBancoOrdExt = value
    End Set
  End Property

  Dim _CtaOrdenante As String
  Public Property CtaOrdenante() As String
    Get
      Return _CtaOrdenante
    End Get
    Set(ByVal value As String)
      _CtaOrdenante = value
    End Set
  End Property

  Dim _RfcEmisorCtaBen As String
  Public Property RfcEmisorCtaBen() As String
    Get
      Return _RfcEmisorCtaBen
    End Get
    Set(ByVal value As String)
      _RfcEmisorCtaBen = value
    End Set
  End Property

  Dim _CtaBeneficiario As String
  Public Property CtaBeneficiario() As String
    Get
      Return _CtaBeneficiario
    End Get
    Set(ByVal value As String)
      _CtaBeneficiario = value
    End Set
  End Property

  Dim _TipoCadPago As String
  Public Property TipoCadPago() As String
    Get
      Return _TipoCadPago
    End Get
    Set(ByVal value As String)
      _TipoCadPago = value
    End Set
  End Property

  Dim _CertPago As String
  Public Property CertPago() As String
    Get
      Return _CertPago
    End Get
    Set(ByVal value As String)
      _CertPago = value
    End Set
  End Property

  ''' <summary>
  ''' CertPago, CadPago and SelloPago are opaque strings to this class; they are neither verified
  ''' nor derived from the other fields.
  ''' </summary>
  Dim _CadPago As String
  Public Property CadPago() As String
    Get
      Return _CadPago
    End Get
    Set(ByVal value As String)
      _CadPago = value
    End Set
  End Property

  Dim _SelloPago As String
  Public Property SelloPago() As String
    Get
      Return _SelloPago
    End Get
    Set(ByVal value As String)
      _SelloPago = value
    End Set
  End Property

#End Region

  ''' <summary>
  ''' The setter replaces the list reference without copying and accepts Nothing. After that,
  ''' callers that Add to Documentos would fail with a NullReferenceException.
  ''' </summary>
  Dim _Documentos As List(Of CLS_DoctoRelacionado)
  Public Property Documentos() As List(Of CLS_DoctoRelacionado)
    Get
      Return _Documentos
    End Get
    Set(ByVal value As List(Of CLS_DoctoRelacionado))
      _Documentos = value
    End Set
  End Property

  Dim _Impuestos As List(Of CLS_Impuestos)
  Public Property Impuestos() As List(Of CLS_Impuestos)
    Get
      Return _Impuestos
    End Get
    Set(ByVal value As List(Of CLS_Impuestos))
      _Impuestos = value
    End Set
  End Property

  Dim _OperacionId As Integer
  Public Property OperacionId() As Integer
    Get
      Return _OperacionId
    End Get
    Set(ByVal value As Integer)
      _OperacionId = value
    End Set
  End Property

  Dim _RFC As String
  Public Property RFC() As String
    Get
      Return _RFC
    End Get
    Set(ByVal value As String)
      _RFC = value
    End Set
  End Property

  ''' <summary>
  ''' A String rather than a Boolean, so any text is accepted. The constructor starts it at "",
  ''' which is neither "True" nor "False".
  ''' </summary>
  Dim _IsGenerated As String
  Public Property IsGenerated() As String
    Get
      Return _IsGenerated
    End Get
    Set(ByVal value As String)
      _IsGenerated = value
    End Set
  End Property

  ''' <summary>
  ''' ComprobanteId and ComprobanteBookId are strings, while OperacionId and the header's
  ''' identifiers are integers. Comparing across them needs a conversion.
  ''' </summary>
  Dim _ComprobanteId As String
  Public Property ComprobanteId() As String
    Get
      Return _ComprobanteId
    End Get
    Set(ByVal value As String)
      _ComprobanteId = value
    End Set
  End Property

  Dim _ComprobanteBookId As String
  Public Property ComprobanteBookId() As String
    Get
      Return _ComprobanteBookId
    End Get
    Set(ByVal value As String)
      _ComprobanteBookId = value
    End Set
  End Property

  ''' <summary>
  ''' TotalPropina and GranTotalPago are independent strings. For example, with Monto "100" and
  ''' TotalPropina "10", GranTotalPago stays "" until something sets it; "110" is never computed
  ''' here.
  ''' </summary>
  Dim _TotalPropina As String
  Public Property TotalPropina() As String
    Get
      Return _TotalPropina
    End Get
    Set(ByVal value As String)
      _TotalPropina = value
    End Set
  End Property

  Dim _GranTotalPago As String
  Public Property GranTotalPago() As String
    Get
      Return _GranTotalPago
    End Get
    Set(ByVal value As String)
      _GranTotalPago = value
    End Set
  End Property

  Dim _NoDeControl As String
  Public Property NoDeControl() As String
    Get
      Return _NoDeControl
    End Get
    Set(ByVal value As String)
      _NoDeControl = value
    End Set
  End Property

  ''' <summary>
  ''' The ten Observaciones slots are not set by the constructor, so they start as Nothing, unlike
  ''' most string properties, which start as "". The &amp; operator treats Nothing as empty, but
  ''' calling an instance method such as Trim on an unset slot throws a NullReferenceException.
  ''' </summary>
  Dim _Observaciones As String
  Public Property Observaciones() As String
    Get
      Return _Observaciones
    End Get
    Set(ByVal value As String)
      _Observaciones = value
    End Set
  End Property

  Dim _Observaciones2 As String
  Public Property Observaciones2() As String
    Get
      Return _Observaciones2
    End Get
    Set(ByVal value As String)
      _Observaciones2 = value
    End Set
  End Property

  Dim _Observaciones3 As String
  Public Property Observaciones3() As String
    Get
      Return _Observaciones3
    End Get
    Set(ByVal value As String)
      _Observaciones3 = value
    End Set
  End Property

  Dim _Observaciones4 As String
  Public Property Observaciones4() As String
    Get
      Return _Observaciones4
    End Get
    Set(ByVal value As String)
      _Observaciones4 = value
    End Set
  End Property

  Dim _Observaciones5 As String
  Public Property Observaciones5() As String
    Get
      Return _Observaciones5
    End Get
    Set(ByVal value As String)
      _Observaciones5 = value
    End Set
  End Property

  Dim _Observaciones6 As String
  Public Property Observaciones6() As String
    Get
      Return _Observaciones6
    End Get
    Set(ByVal value As String)
      _Observaciones6 = value
    End Set
  End Property

  Dim _Observaciones7 As String
  Public Property Observaciones7() As String
    Get
      Return _Observaciones7
    End Get
    Set(ByVal value As String)
      _Observaciones7 = value
    End Set
  End Property

  Dim _Observaciones8 As String
  Public Property Observaciones8() As String
    Get
      Return _Observaciones8
    End Get
    Set(ByVal value As String)
      _Observaciones8 = value
    End Set
  End Property

  Dim _Observaciones9 As String
  Public Property Observaciones9() As String
    Get
      Return _Observaciones9
    End Get
    Set(ByVal value As String)
      _Observaciones9 = value
    End Set
  End Property

  Dim _Observaciones10 As String
  Public Property Observaciones10() As String
    Get
      Return _Observaciones10
    End Get
    Set(ByVal value As String)
      _Observaciones10 = value
    End Set
  End Property

  ''' <summary>
  ''' The ten Extranumerico slots are Decimal and start at 0 by language default, since the
  ''' constructor does not touch them. An unset slot therefore looks the same as one explicitly set
  ''' to 0.
  ''' </summary>
  Dim _Extranumerico As Decimal
  Public Property Extranumerico() As Decimal
    Get
      Return _Extranumerico
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico = value
    End Set
  End Property

  Dim _Extranumerico2 As Decimal
  Public Property Extranumerico2() As Decimal
    Get
      Return _Extranumerico2
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico2 = value
    End Set
  End Property

  Dim _Extranumerico3 As Decimal
  Public Property Extranumerico3() As Decimal
    Get
      Return _Extranumerico3
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico3 = value
    End Set
  End Property

  Dim _Extranumerico4 As Decimal
  Public Property Extranumerico4() As Decimal
    Get
      Return _Extranumerico4
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico4 = value
    End Set
  End Property

  Dim _Extranumerico5 As Decimal
  Public Property Extranumerico5() As Decimal
    Get
      Return _Extranumerico5
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico5 = value
    End Set
  End Property

  Dim _Extranumerico6 As Decimal
  Public Property Extranumerico6() As Decimal
    Get
      Return _Extranumerico6
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico6 = value
    End Set
  End Property

  Dim _Extranumerico7 As Decimal
  Public Property Extranumerico7() As Decimal
    Get
      Return _Extranumerico7
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico7 = value
    End Set
  End Property

  Dim _Extranumerico8 As Decimal
  Public Property Extranumerico8() As Decimal
    Get
      Return _Extranumerico8
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico8 = value
    End Set
  End Property

  Dim _Extranumerico9 As Decimal
  Public Property Extranumerico9() As Decimal
    Get
      Return _Extranumerico9
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico9 = value
    End Set
  End Property

  Dim _Extranumerico10 As Decimal
  Public Property Extranumerico10() As Decimal
    Get
      Return _Extranumerico10
    End Get
    Set(ByVal value As Decimal)
      _Extranumerico10 = value
    End Set
  End Property

#Region "CDFI Relacionados"

  ''' <summary>
  ''' Neither this field nor UUIDCFDIRelacionado is set in the constructor, so both start as Nothing
  ''' rather than "".
  ''' </summary>
  Dim _TipoRelacionCFDIRelacionado As String
  Public Property TipoRelacionCFDIRelacionado() As String
    Get
      Return _TipoRelacionCFDIRelacionado
    End Get
    Set(ByVal value As String)
      _TipoRelacionCFDIRelacionado = value
    End Set
  End Property

  Dim _UUIDCFDIRelacionado As String
  Public Property UUIDCFDIRelacionado() As String
    Get
      Return _UUIDCFDIRelacionado
    End Get
    Set(ByVal value As String)
      _UUIDCFDIRelacionado = value
    End Set
  End Property

  ''' <summary>
  ''' Declared Private explicitly, unlike the Dim fields above, though the access is the same. It
  ''' starts at 0, both by default and by the constructor.
  ''' </summary>
  Private _IDCliente As Integer
  Public Property IDCliente() As Integer
    Get
      Return _IDCliente
    End Get
    Set(ByVal value As Integer)
      _IDCliente = value
    End Set
  End Property

#End Region

#End Region

#Region "Constructor"


  ''' <summary>
  ''' Sets most string fields to "" and the integers to 0, and creates the two lists. It leaves the
  ''' Observaciones slots and the two related-document strings as Nothing, and the Decimal slots at
  ''' their default of 0.
  ''' </summary>
  Sub New()
    _ID = 0
    CuentaPago = ""
    _FechaPago = ""
    _FormaDePagoP = ""
    _MonedaP = ""
    _TipoCambioP = ""
    _Monto = ""
    _NumOperacion = ""
    _RfcEmisorCtaOrd = ""
    _NomBancoOrdExt = ""
    _CtaOrdenante = ""
    _RfcEmisorCtaBen = ""
    _CtaBeneficiario = ""
    _TipoCadPago = ""
    _CertPago = ""
    _CadPago = ""
    _SelloPago = ""
    ' Creating both lists here is what lets callers Add to Documentos and Impuestos right after
    ' New, without a null check.
    _Documentos = New List(Of CLS_DoctoRelacionado)
    _Impuestos = New List(Of CLS_Impuestos)
    _OperacionId = 0
    _RFC = ""
    _IsGenerated = ""
    _ComprobanteId = ""
    _ComprobanteBookId = ""
    _TotalPropina = ""
    _GranTotalPago = ""
    _NoDeControl = ""
    _IDCliente = 0
  End Sub


#End Region

End Class
End Namespace
