' Holds plain, mutable data for one related-document record and its taxes. CLS_DoctoRelacionado
' carries identifiers, currency, instalment and balance values, and an ImpuestosDR object.
' CLS_Impuestos groups lists of CLS_Retencion and CLS_Traslado lines with their totals. No member
' computes or checks anything: every property only reads or writes its backing field, so callers
' fill the objects and read them back. Each class has a nested Fields class of string keys that
' name its values, and each constructor gives the fields a starting value, with the exceptions
' noted below.
Imports CFDLib.Entities.Cfd40

Namespace EntityObjects.Complementos
Public Class CLS_DoctoRelacionado

#Region "Nested Types"
    ''' <summary>
    ''' String keys for this class's values. Each constant equals its property name except ID, which
    ''' maps to "NUM_DOC", as it does in every Fields class in this file. NoControl has a key here,
    ''' while TipoCambioFactura has none.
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
        Public Const NoControl As String = "NoControl"
        Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
        Public Const NumRegIdTrib As String = "NumRegIdTrib"
        Public Const PropinaAnt As String = "PropinaAnt"
        Public Const PropinaPagada As String = "PropinaPagada"
        Public Const PropinaInsoluto As String = "PropinaInsoluto"
        Public Const GranTotal As String = "GranTotal"
        Public Const ObjetoImpDR As String = "ObjetoImpDR"
        Public Const ImpuestosDR As String = "ImpuestosDR"
    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Sets every backing field to the same value its declaration already gave, so a new object
    ''' starts with empty strings, zero IDs and a fresh Impuestos. NoControl and TipoCambioFactura
    ''' are not touched here, so NoControl stays Nothing and TipoCambioFactura stays 0.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._IdDocumento = ""
        Me._Serie = ""
        Me._Folio = ""
        Me._MonedaDR = ""
        Me._TipoCambioDR = ""
        Me._MetodoDePagoDR = ""
        Me._NumParcialidad = ""
        Me._ImpSaldoAnt = ""
        Me._ImpPagado = ""
        Me._ImpSaldoInsoluto = ""
        Me._OperacionId = 0
        Me._ResidenciaFiscal = ""
        Me._NumRegIdTrib = ""
        Me._PropinaAnt = ""
        Me._PropinaPagada = ""
        Me._PropinaInsoluto = ""
        Me._GranTotal = ""
        Me._ObjetoImpDR = ""

        ' ImpuestosDR is created here so callers can set its members without a null check. Its
        ' type is Impuestos, not the CLS_Impuestos declared later in this file.
        Me._ImpuestosDR = New Impuestos
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _IdDocumento As String = ""
    Public Property IdDocumento() As String
        Get
            Return Me._IdDocumento
        End Get
        Set(ByVal value As String)
            Me._IdDocumento = value
        End Set
    End Property

    Private _Serie As String = ""
    Public Property Serie() As String
        Get
            Return Me._Serie
        End Get
        Set(ByVal value As String)
            Me._Serie = value
        End Set
    End Property

    Private _Folio As String = ""
    Public Property Folio() As String
        Get
            Return Me._Folio
        End Get
        Set(ByVal value As String)
            Me._Folio = value
        End Set
    End Property

    Private _MonedaDR As String = ""
    Public Property MonedaDR() As String
        Get
            Return Me._MonedaDR
        End Get
        Set(ByVal value As String)
            Me._MonedaDR = value
        End Set
    End Property

    ''' <summary>
    ''' The exchange rate is kept as text, unlike TipoCambioFactura below, which is a Decimal. The
    ''' two are independent, and nothing here keeps them in step.
    ''' </summary>
    Private _TipoCambioDR As String = ""
    Public Property TipoCambioDR() As String
        Get
            Return Me._TipoCambioDR
        End Get
        Set(ByVal value As String)
            Me._TipoCambioDR = value
        End Set
    End Property

    Private _MetodoDePagoDR As String = ""
    Public Property MetodoDePagoDR() As String
        Get
            Return Me._MetodoDePagoDR
        End Get
        Set(ByVal value As String)
            Me._MetodoDePagoDR = value
        End Set
    End Property

    Private _NumParcialidad As String = ""
    Public Property NumParcialidad() As String
        Get
            Return Me._NumParcialidad
        End Get
        Set(ByVal value As String)
            Me._NumParcialidad = value
        End Set
    End Property

    ''' <summary>
    ''' The previous balance, amount paid and remaining balance are all stored as strings. Nothing
    ''' here checks that they are numeric or that remaining equals previous minus paid: "1000.00",
    ''' "400.00" and "600.00" are held exactly as given, and so would be a set that does not add up.
    ''' </summary>
    Private _ImpSaldoAnt As String = ""
    Public Property ImpSaldoAnt() As String
        Get
            Return Me._ImpSaldoAnt
        End Get
        Set(ByVal value As String)
            Me._ImpSaldoAnt = value
        End Set
    End Property

    Private _ImpPagado As String = ""
    Public Property ImpPagado() As String
        Get
            Return Me._ImpPagado
        End Get
        Set(ByVal value As String)
            Me._ImpPagado = value
        End Set
    End Property

    Private _ImpSaldoInsoluto As String = ""
    Public Property ImpSaldoInsoluto() As String
        Get
            Return Me._ImpSaldoInsoluto
        End Get
        Set(ByVal value As String)
            Me._ImpSaldoInsoluto = value
        End Set
    End Property

    ''' <summary>
    ''' Integer link whose key name also appears in CLS_Impuestos, CLS_Retencion and CLS_Traslado.
    ''' It stays 0 until a caller assigns it.
    ''' </summary>
    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other strings, this field has no initializer and the constructor does not set it.
    ''' NoControl therefore reads as Nothing until assigned, and code that calls string methods on
    ''' it has to check for Nothing first.
    ''' </summary>
    Private _NoControl As String
    Public Property NoControl() As String
        Get
            Return Me._NoControl
        End Get
        Set(ByVal value As String)
            Me._NoControl = value
        End Set
    End Property
    Private _ResidenciaFiscal As String = ""
    Public Property ResidenciaFiscal() As String
        Get
            Return Me._ResidenciaFiscal
        End Get
        Set(ByVal value As String)
            Me._ResidenciaFiscal = value
        End Set
    End Property
    Private _NumRegIdTrib As String = ""
    Public Property NumRegIdTrib() As String
        Get
            Return Me._NumRegIdTrib
        End Get
        Set(ByVal value As String)
            Me._NumRegIdTrib = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented Decimal that defaults to 0 and has no matching constant in Fields.
    ''' </summary>
    Public Property TipoCambioFactura As Decimal


    ''' <summary>
    ''' The tip amounts and GranTotal are text like the other amounts, and this class does no
    ''' validation on them.
    ''' </summary>
    Private _PropinaAnt As String = ""
    Public Property PropinaAnt() As String
        Get
            Return Me._PropinaAnt
        End Get
        Set(ByVal value As String)
            Me._PropinaAnt = value
        End Set
    End Property
    Private _GranTotal As String = ""
    Public Property GranTotal() As String
        Get
            Return Me._GranTotal
        End Get
        Set(ByVal value As String)
            Me._GranTotal = value
        End Set
    End Property

    Private _PropinaPagada As String = ""
    Public Property PropinaPagada() As String
        Get
            Return Me._PropinaPagada
        End Get
        Set(ByVal value As String)
            Me._PropinaPagada = value
        End Set
    End Property

    Private _PropinaInsoluto As String = ""
    Public Property PropinaInsoluto() As String
        Get
            Return Me._PropinaInsoluto
        End Get
        Set(ByVal value As String)
            Me._PropinaInsoluto = value
        End Set
    End Property

    Private _ObjetoImpDR As String = ""
    Public Property ObjetoImpDR() As String
        Get
            Return Me._ObjetoImpDR
        End Get
        Set(ByVal value As String)
            Me._ObjetoImpDR = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns this same instance, so changes made through it show up in this record. A
    ''' set replaces the instance entirely, and the value may be Nothing.
    ''' </summary>
    Private _ImpuestosDR As Impuestos
    Public Property ImpuestosDR() As Impuestos

        Get
            Return Me._ImpuestosDR
        End Get
        Set(ByVal value As Impuestos)
            Me._ImpuestosDR = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Groups the withheld and transferred tax lines for one record with their totals as strings. The
''' totals are stored, not summed from the lists, so callers must keep them consistent with
''' Retenciones and Traslados.
''' </summary>
Public Class CLS_Impuestos

#Region "Nested Types"
    Public Class Fields

        Public Const ID As String = "NUM_DOC"
        Public Const TotalImpuestosRetenidos As String = "TotalImpuestosRetenidos"
        Public Const TotalImpuestosTrasladados As String = "TotalImpuestosTrasladados"
        Public Const OperacionId As String = "OperacionId"
    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates empty Retenciones and Traslados lists so callers can Add lines at once. The totals
    ''' start as empty strings and OperacionId starts at 0.
    ''' </summary>
    Public Sub New()
        Me._ID = 0
        Me._TotalImpuestosRetenidos = ""
        Me._TotalImpuestosTrasladados = ""

        Me._Retenciones = New List(Of CLS_Retencion)
        Me._Traslados = New List(Of CLS_Traslado)

        Me._OperacionId = 0
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _TotalImpuestosRetenidos As String = ""
    Public Property TotalImpuestosRetenidos() As String
        Get
            Return Me._TotalImpuestosRetenidos
        End Get
        Set(ByVal value As String)
            Me._TotalImpuestosRetenidos = value
        End Set
    End Property

    Private _TotalImpuestosTrasladados As String = ""
    Public Property TotalImpuestosTrasladados() As String
        Get
            Return Me._TotalImpuestosTrasladados
        End Get
        Set(ByVal value As String)
            Me._TotalImpuestosTrasladados = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's list instance, so afterwards this object and the caller share
    ''' that list. Assigning Nothing discards the empty list made by the constructor.
    ''' </summary>
    Private _Retenciones As List(Of CLS_Retencion)
    Public Property Retenciones() As List(Of CLS_Retencion)
        Get
            Return Me._Retenciones
        End Get
        Set(ByVal value As List(Of CLS_Retencion))
            Me._Retenciones = value
        End Set
    End Property
    Private _Traslados As List(Of CLS_Traslado)
    Public Property Traslados() As List(Of CLS_Traslado)
        Get
            Return Me._Traslados
        End Get
        Set(ByVal value As List(Of CLS_Traslado))
            Me._Traslados = value
        End Set
    End Property

    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property


#End Region

End Class
''' <summary>
''' One withheld tax line. Base and TasaOCuota are Decimals here, while Impuesto, TipoFactor and
''' Importe are strings.
''' </summary>
Public Class CLS_Retencion

#Region "Nested Types"
    Public Class Fields

        Public Const ID As String = "NUM_DOC"

        Public Const Impuesto As String = "Impuesto"
        Public Const Importe As String = "Importe"
        Public Const OperacionId As String = "OperacionId"
        Public Const Base As String = "Base"
        Public Const TipoFactor As String = "TipoFactor"
        Public Const TasaOCuota As String = "TasaOCuota"

    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Base and TasaOCuota start at 0. Nothing here derives Importe from them: with Base 1000 and
    ''' TasaOCuota 0.10, Importe is not set to 100 but keeps whatever string it is given.
    ''' </summary>
    Public Sub New()
        Me._ID = 0

        Me._Impuesto = ""
        Me._Importe = ""
        Me._OperacionId = 0
        Me._Base = 0
        Me._TipoFactor = ""
        Me._TasaOCuota = 0
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _Impuesto As String = ""
    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Private _Importe As String = ""
    Public Property Importe() As String
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As String)
            Me._Importe = value
        End Set
    End Property


    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets make Base an escaped identifier; callers still write it as Base.
    ''' </summary>
    Private _Base As Decimal = 0
    Public Property [Base]() As Decimal
        Get
            Return Me._Base
        End Get
        Set(ByVal value As Decimal)
            Me._Base = value
        End Set
    End Property

    Private _TipoFactor As String = ""
    Public Property TipoFactor() As String
        Get
            Return Me._TipoFactor
        End Get
        Set(ByVal value As String)
            Me._TipoFactor = value
        End Set
    End Property

    Private _TasaOCuota As Decimal = 0
    Public Property TasaOCuota() As Decimal
        Get
            Return Me._TasaOCuota
        End Get
        Set(ByVal value As Decimal)
            Me._TasaOCuota = value
        End Set
    End Property


#End Region

End Class
''' <summary>
''' One transferred tax line with the same members as CLS_Retencion, except that TasaOCuota is a
''' String here rather than a Decimal. Code that copies values between the two types must convert
''' that member.
''' </summary>
Public Class CLS_Traslado

#Region "Nested Types"
    Public Class Fields

        Public Const ID As String = "NUM_DOC"

        Public Const Impuesto As String = "Impuesto"
        Public Const TipoFactor As String = "TipoFactor"
        Public Const TasaOCuota As String = "TasaOCuota"
        Public Const Importe As String = "Importe"
        Public Const OperacionId As String = "OperacionId"
        Public Const Base As String = "Base"
    End Class
#End Region

#Region "Constructors"

    ''' <summary>
    ''' TasaOCuota starts as an empty string rather than 0 because its type here is String, while
    ''' Base, a Decimal, starts at 0.
    ''' </summary>
    Public Sub New()
        Me._ID = 0

        Me._Impuesto = ""
        Me._TipoFactor = ""
        Me._TasaOCuota = ""
        Me._Importe = ""
        Me._OperacionId = 0
        Me._Base = 0
    End Sub

#End Region

#Region "Properties"
    Private _ID As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Private _Impuesto As String = ""
    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Private _TipoFactor As String = ""
    Public Property TipoFactor() As String
        Get
            Return Me._TipoFactor
        End Get
        Set(ByVal value As String)
            Me._TipoFactor = value
        End Set
    End Property

    ''' <summary>
    ''' Any text, numeric or not, is accepted as the rate; parsing it into a number is left to the
    ''' caller.
    ''' </summary>
    Private _TasaOCuota As String = ""
    Public Property TasaOCuota() As String
        Get
            Return Me._TasaOCuota
        End Get
        Set(ByVal value As String)
            Me._TasaOCuota = value
        End Set
    End Property

    Private _Importe As String = ""
    Public Property Importe() As String
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As String)
            Me._Importe = value
        End Set
    End Property

    Private _OperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    Private _Base As Decimal = 0
    Public Property [Base]() As Decimal
        Get
            Return Me._Base
        End Get
        Set(ByVal value As Decimal)
            Me._Base = value
        End Set
    End Property


#End Region

End Class
End Namespace
