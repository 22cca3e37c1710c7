' Holds the data of one comprobante as a set of independent properties: folio and certificate
' data, seal and XML text, issuer and receiver details, amounts, payment state, and several
' cancellation flags and statuses. Almost every property only reads or writes its own backing
' field. The exceptions are ReceptorRfc, whose getter passes the stored text through
' MOD_Funciones.ParseRfcString, and the untyped EmisorRFC and EmisorName. The constructor gives
' most fields a known starting value, so a fresh instance can be read before anything is loaded
' into it. The nested FieldName class supplies a string key for most stored values. The enums name
' cancellation statuses, cancellability and a direction.
Imports System
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Procnasa
Imports LORVAVEX.CFDI.CFDv4
Imports System.Windows.Forms
Imports DevExpress.Utils


''' <summary>
''' No setter here checks its value or updates another property. Keeping related values consistent
''' is up to the code that fills the instance: Total against its parts, IsPaid against PaidOn and
''' Saldo, and the cancellation flags against EstatusCancelacion.
''' </summary>
Public Class CLS_ComprobanteInfo


#Region "CLASSES"


#End Region

#Region "ENUMERACIONES"
    ''' <summary>
    ''' The explicit values 0 to 8 let a stored integer map straight to a member, so 6 reads back as
    ''' EnProceso. The constructor never sets EstatusCancelacion, so a new instance holds Ninguno,
    ''' the zero value.
    ''' </summary>
    Public Enum eEstatusCancelacion
        '(cancelado, cancelado sin aceptación, cancelado con aceptación,
        'aceptación de cancelación, plazo vencido, en proceso, solicitud rechazada, rechazo de cancelación)
        Ninguno = 0
        Cancelado = 1
        CanceladoSinAceptacion = 2
        CanceladoConAceptacion = 3
        AceptacionCancelacion = 4
        PlazoVencido = 5
        EnProceso = 6
        SolicitudRechazada = 7
        RechazoCancelacion = 8
    End Enum
#End Region

#Region "PROPIEDADES"

    ''' <summary>
    ''' These are the backing fields for IsCancelled and isCancelledSAT. They are declared apart
    ''' from the other backing fields and start as False; the constructor sets them to False again.
    ''' </summary>
    Private m_isCancelled As Boolean = False
    Private m_isCancelledSAT As Boolean = False

#Region " FieldName "
    ''' <summary>
    ''' These are the string keys, one per stored value. Most match the property name, but several
    ''' do not: Id uses "num_doc", CreatedOn uses "fha_alta", NumeroControl, NumeroOrden and
    ''' NumeroRemision use "NoControl", "NoDeOrden" and "NoRemision", and FechaPedimento pairs with
    ''' FhaPedimento. Always look a value up by its constant, not by the property name.
    ''' DigitalSealSAT, ComprobanteBookId, Impresiones and IsEspecial have no key here.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Version As String = "version"
        Public Const FolioSeries As String = "FolioSeries"
        Public Const FolioNumber As String = "FolioNumber"
        Public Const FolioApprovalNumber As String = "FolioApprovalNumber"
        Public Const FolioApprovalYear As String = "FolioApprovalYear"
        Public Const CertificateSerialNumber As String = "CertificateSerialNumber"
        Public Const OriginalString As String = "OriginalString"
        Public Const OriginalStringSAT As String = "OriginalStringSAT"
        Public Const DigitalSeal As String = "DigitalSeal"
        Public Const CFDXML As String = "CFDXML"
        Public Const CreatedOn As String = "fha_alta"
        Public Const InvoiceDate As String = "InvoiceDate"
        Public Const OperationType As String = "OperationType"
        Public Const SerieId As String = "SerieId"
        Public Const OperationBookId As String = "OperationBookId"
        Public Const OperationId As String = "OperationId"
        Public Const IsSent As String = "IsSent"
        Public Const Email As String = "Email"
        Public Const Departamento As String = "Departamento"
        Public Const IsCancelled As String = "IsCancelled"
        Public Const CancelledOn As String = "CancelledOn"
        Public Const IsCancelledSAT As String = "IsCancelledSAT"
        Public Const CancelledOnSAT As String = "CancelledOnSAT"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const IsProgramado As String = "IsProgramado"
        Public Const IsPaid As String = "IsPaid"
        Public Const PaidOn As String = "PaidOn"
        ''' <summary>
        ''' The key text is "ReceptorRFC" while the property is ReceptorRfc, so a case-sensitive
        ''' lookup must use this exact text.
        ''' </summary>
        Public Const ReceptorRfc As String = "ReceptorRFC"
        Public Const ReceptorName As String = "ReceptorName"
        Public Const SubTotal As String = "SubTotal"
        Public Const Descuento As String = "Descuento"
        Public Const TasaIVA As String = "TasaIVA"
        Public Const IVA As String = "IVA"
        Public Const IvaRetenido As String = "IvaRetenido"
        Public Const IsrRetenido As String = "IsrRetenido"
        Public Const Total As String = "Total"
        Public Const SATReport As String = "SATReport"
        Public Const NumeroControl As String = "NoControl"
        Public Const NumeroOrden As String = "NoDeOrden"
        Public Const NumeroRemision As String = "NoRemision"
        Public Const Pedimento As String = "Pedimento"
        Public Const FhaPedimento As String = "FhaPedimento"
        Public Const Aduana As String = "Aduana"
        Public Const ReceptorResponse As String = "ReceptorResponse"
        Public Const UUID As String = "UUID"
        Public Const FechaTimbrado As String = "FechaTimbrado"
        Public Const EmisorClave As String = "EmisorClave"
        Public Const EmisorRFC As String = "EmisorRFC"
        Public Const EmisorName As String = "EmisorName"
        Public Const SendToHub As String = "SendToHub"
        Public Const codeProject As String = "codeProject"
        Public Const Moneda As String = "Moneda"
        Public Const Paridad As String = "Paridad"
        Public Const IsInZalrevik As String = "IsInZalrevik"
        Public Const IsValid As String = "IsValid"
        Public Const IsCancelledInZalrevik As String = "IsCancelledInZalrevik"
        Public Const PDFFile As String = "PDFFile"
        Public Const AcuseCancelado As String = "AcuseCancelado"
        Public Const PSECFDI As String = "PSECFDI"
        Public Const TotalEnLetras As String = "TotalEnLetras"
        Public Const CertificadoSAT As String = "CertificadoSAT"
        Public Const TimbreDigital As String = "TimbreDigital"
        Public Const ValInterna As String = "ValInterna"
        Public Const FechaActualizacionSAT As String = "FechaActualizacionSAT"
        Public Const EstatusSAT As String = "EstatusSAT"
        Public Const Saldo As String = "Saldo"
        Public Const Liquidado As String = "Liquidado"
        Public Const Listanegra As String = "Listanegra"
        Public Const EstatusRelacion As String = "EstatusRelacion"
        Public Const Sucursal As String = "Sucursal"
        Public Const LugarExpedicion As String = "LugarExpedicion"
        Public Const EstadoPagado As String = "EstadoPagado"
        Public Const EstatusCancelacion As String = "EstatusCancelacion"
        Public Const PSECFDICAN As String = "PSECFDICAN"
        Public Const FolioCancelacion As String = "FolioCancelacion"
        Public Const IDCliente As String = "IDCliente"
        Public Const AgrupacionId As String = "AgrupacionId"
        ''' <summary>
        ''' The spelling "Opearation" is shared with the property OpearationIdRefacturado, so
        ''' renaming only one of them breaks the match between key and property.
        ''' </summary>
        Public Const OpearationIdRefacturado As String = "OpearationIdRefacturado"
        Public Const EsCancelable As String = "EsCancelable"
        Public Const PeriodicidadSAT As String = "PeriodicidadSAT"
        Public Const Meses As String = "Meses"
        Public Const Anio As String = "Anio"
        Public Const Exportacion As String = "Exportacion"
        Public Const FacAtrAdquirente As String = "FacAtrAdquirente"
        Public Const MotivoSAT As String = "MotivoSAT"
        Public Const FolioSustitucion As String = "FolioSustitucion"
    End Class
#End Region

    ''' <summary>
    ''' The constructor does not set this field, so PrintRule returns Nothing until a rule is
    ''' assigned. Callers must check for Nothing before using it.
    ''' </summary>
    Private m_PRINtRULE As CLS_RuleInfo
#End Region

    ''' <summary>
    ''' The three members take the implicit values 0, 1 and 2. No property of this class holds a
    ''' value of this enum.
    ''' </summary>
    Public Enum eCFDDirection
        FacturasEmitidas
        FacturasRecibidas
        RecibosEmitidos
    End Enum

#Region "FUNCIONES PUBLICAS"

    ''' <summary>
    ''' Each field set here gets a value other than Nothing, so a new instance can be read without
    ''' null checks on those fields. The string properties not listed here stay Nothing until
    ''' assigned: PSECFDI, AcuseCancelado, MotivoSAT, FolioSustitucion, EstatusSAT and
    ''' LugarExpedicion. PrintRule also stays Nothing.
    ''' </summary>
    Public Sub New()

        ' ClaveCliente, IsProgramado, IsPaid and the emisor, project, currency and rate fields are
        ' assigned here and again further down, with identical values both times. The order of the
        ' two groups does not change the result.
        m_ClaveCliente = ""
        m_IsProgramado = False
        m_isPaid = False
        
        m_EmisorClave = ""
        m_EmisorRFC = ""
        m_EmisorName = ""
        m_codeProject = ""
        m_Moneda = ""
        m_Paridad = 0

        m_ID = 0
        m_Version = ""
        m_FolioSeries = ""
        ' m_FolioNumber is a String, so the integer 0 is converted and FolioNumber starts as the
        ' text "0", not as an empty string.
        m_FolioNumber = 0
        m_FolioApprovalNumber = 0
        m_FolioApprovalYear = 0
        m_CertificateSerialNumber = ""
        m_OriginalString = ""
        m_OriginalStringSAT = ""
        m_DigitalSeal = ""
        m_DigitalSealSAT = ""
        m_CFDXML = ""
        ' Date.MinValue serves as the "no date yet" value for the invoice, creation, cancellation
        ' and payment dates.
        m_InvoiceDate = Date.MinValue
        m_CreatedOn = Date.MinValue
        m_OperationType = 0
        m_SerieId = 0
        m_OperationBookId = 0
        m_OperationId = 0
        m_isSent = False
        m_eMail = ""
        m_isCancelled = False
        m_cancelledOn = Date.MinValue
        m_isCancelledSAT = False
        m_cancelledOnSAT = Date.MinValue
        m_ClaveCliente = ""
        m_IsProgramado = False
        m_isPaid = False
        m_PaidOn = Date.MinValue
        m_EmisorClave = ""
        m_EmisorRFC = ""
        m_EmisorName = ""
        m_receptorRFC = ""
        m_receptorName = ""
        m_receptorResponse = ""
        m_Pedimento = ""
        m_FechaPedimento = ""
        m_Aduana = ""
        m_subTotal = 0
        m_descuento = 0
        m_iva = 0
        m_ivaRetenido = 0
        m_isrRetenido = 0
        m_total = 0
        m_satReport = ""
        m_NumeroControl = ""
        m_NumeroOrden = ""
        m_NumeroRemision = ""
        m_BookId = 0
        m_Impresiones = 0
        m_UUID = ""
        ' FechaTimbrado is the one date here that starts at 1900-01-01 instead of Date.MinValue. A
        ' test for "not stamped yet" must compare against that date, not against MinValue.
        m_FechaTimbrado = CDate("1900-01-01")
        ' The tax list starts as an empty list, not Nothing, so adding to it needs no prior check.
        m_IMPUESTOS = New List(Of CLS_ImpuestoInfo)
        m_SendToHub = False
        m_codeProject = ""
        m_Moneda = ""
        m_Paridad = 0
        ' Departamento and Sucursal start as the text "50" and "1", not as empty strings. An
        ' instance that is never filled in still reports these values.
        m_Departamento = "50"
        ' This assignment goes through the property rather than the field. The effect is the same,
        ' because the setter only stores the value.
        Me.IsCancelledInZalrevik = False
        m_PDFFile = ""
        m_TotalEnLetras = ""
        m_CertificadoSAT = ""
        m_TimbreDigital = ""
        m_ValInterna = ""
        m_Listanegra = ""
        m_Sucursal = "1"
        ' CStr(0) makes FolioCancelacion start as the text "0", matching how FolioNumber starts.
        Me.FolioCancelacion = CStr(0)
        m_OpearationIdRefacturado = 0

        ' NINGUNO is the first member of the enum, value 0, which is also the field's default
        ' without this line.
        m_EsCancelable = eEsCancelable.NINGUNO
        m_PeriodicidadSAT = ""
        m_Meses = ""
        m_Anio = 0
        m_Exportacion = ""
        m_FacAtrAdquirente = ""

    End Sub

#End Region

    Private m_PSECFDI As String
    ''' <summary>
    ''' The constructor does not set this field, so PSECFDI reads Nothing until a value is assigned.
    ''' </summary>
    Public Property PSECFDI As String
        Get
            Return m_PSECFDI
        End Get
        Set(value As String)
            m_PSECFDI = value
        End Set
    End Property

#Region "PROPIEDADES"


    Private m_ID As Integer
    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    Private m_Version As String
    Public Property Version As String
        Get
            Return m_Version
        End Get
        Set(ByVal value As String)
            m_Version = value
        End Set
    End Property


    Private m_FolioSeries As String
    Public Property FolioSeries As String
        Get
            Return m_FolioSeries
        End Get
        Set(ByVal value As String)
            m_FolioSeries = value
        End Set
    End Property

    ''' <summary>
    ''' The folio is kept as text, so a value set as "00123" keeps its leading zeros.
    ''' </summary>
    Private m_FolioNumber As String
    Public Property FolioNumber As String
        Get
            Return m_FolioNumber
        End Get
        Set(ByVal value As String)
            m_FolioNumber = value
        End Set
    End Property

    Private m_FolioApprovalNumber As Integer
    Public Property FolioApprovalNumber As Integer
        Get
            Return m_FolioApprovalNumber
        End Get
        Set(ByVal value As Integer)
            m_FolioApprovalNumber = value
        End Set
    End Property

    Private m_FolioApprovalYear As Integer
    Public Property FolioApprovalYear As Integer
        Get
            Return m_FolioApprovalYear
        End Get
        Set(ByVal value As Integer)
            m_FolioApprovalYear = value
        End Set
    End Property

    Private m_CertificateSerialNumber As String
    Public Property CertificateSerialNumber As String
        Get
            Return m_CertificateSerialNumber
        End Get
        Set(ByVal value As String)
            m_CertificateSerialNumber = value
        End Set
    End Property

    Private m_OriginalString As String
    Public Property OriginalString As String
        Get
            Return m_OriginalString
        End Get
        Set(ByVal value As String)
            m_OriginalString = value
        End Set
    End Property

    Private m_OriginalStringSAT As String
    Public Property OriginalStringSAT As String
        Get
            Return m_OriginalStringSAT
        End Get
        Set(ByVal value As String)
            m_OriginalStringSAT = value
        End Set
    End Property

    Private m_DigitalSeal As String
    Public Property DigitalSeal As String
        Get
            Return m_DigitalSeal
        End Get
        Set(ByVal value As String)
            m_DigitalSeal = value
        End Set
    End Property

    Private m_DigitalSealSAT As String
    Public Property DigitalSealSAT As String
        Get
            Return m_DigitalSealSAT
        End Get
        Set(ByVal value As String)
            m_DigitalSealSAT = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the XML text exactly as given. Nothing here parses it or compares it with
    ''' UUID, the seals or the totals, so those properties can disagree with the XML unless the
    ''' caller keeps them in step.
    ''' </summary>
    Private m_CFDXML As String
    Public Property CFDXML As String
        Get
            Return m_CFDXML
        End Get
        Set(ByVal value As String)
            m_CFDXML = value
        End Set
    End Property

    Private m_InvoiceDate As Date
    Public Property InvoiceDate As Date
        Get
            Return m_InvoiceDate
        End Get
        Set(ByVal value As Date)
            m_InvoiceDate = value
        End Set
    End Property

    Private m_CreatedOn As Date
    Public Property CreatedOn As Date
        Get
            Return m_CreatedOn
        End Get
        Set(ByVal value As Date)
            m_CreatedOn = value
        End Set
    End Property

    Private m_OperationType As Integer
    Public Property OperationType As Integer
        Get
            Return m_OperationType
        End Get
        Set(ByVal value As Integer)
            m_OperationType = value
        End Set
    End Property

    Private m_SerieId As Integer
    Public Property SerieId As Integer
        Get
            Return m_SerieId
        End Get
        Set(ByVal value As Integer)
            m_SerieId = value
        End Set
    End Property

    Private m_OperationBookId As Integer
    Public Property OperationBookId As Integer
        Get
            Return m_OperationBookId
        End Get
        Set(ByVal value As Integer)
            m_OperationBookId = value
        End Set
    End Property

    Private m_OperationId As Integer
    Public Property OperationId As Integer
        Get
            Return m_OperationId
        End Get
        Set(ByVal value As Integer)
            m_OperationId = value
        End Set
    End Property

    Private m_isSent As Boolean
    Public Property IsSent As Boolean
        Get
            Return m_isSent
        End Get
        Set(ByVal value As Boolean)
            m_isSent = value
        End Set
    End Property

    Private m_eMail As String
    Public Property Email As String
        Get
            Return m_eMail
        End Get
        Set(ByVal value As String)
            m_eMail = value
        End Set
    End Property


    Private m_Departamento As String
    Public Property Departamento As String
        Get
            Return m_Departamento
        End Get
        Set(ByVal value As String)
            m_Departamento = value
        End Set
    End Property

    ''' <summary>
    ''' This flag, isCancelledSAT and IsCancelledInZalrevik are independent. Setting one leaves the
    ''' others, the cancellation dates and EstatusCancelacion unchanged.
    ''' </summary>
    Public Property IsCancelled As Boolean
        Get
            Return m_isCancelled
        End Get
        Set(ByVal value As Boolean)
            m_isCancelled = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Date.MinValue until set. Setting IsCancelled does not stamp a date here.
    ''' </summary>
    Private m_cancelledOn As Date
    Public Property CancelledOn As Date
        Get
            Return m_cancelledOn
        End Get
        Set(ByVal value As Date)
            m_cancelledOn = value
        End Set
    End Property

    Public Property isCancelledSAT As Boolean
        Get
            Return m_isCancelledSAT
        End Get
        Set(ByVal value As Boolean)
            m_isCancelledSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Likewise stays Date.MinValue until set; it is not tied to isCancelledSAT.
    ''' </summary>
    Private m_cancelledOnSAT As Date
    Public Property CancelledOnSAT As Date
        Get
            Return m_cancelledOnSAT
        End Get
        Set(ByVal value As Date)
            m_cancelledOnSAT = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not set this field, so AcuseCancelado is Nothing until a value is
    ''' assigned.
    ''' </summary>
    Private m_AcuseCancelado As String
    Public Property AcuseCancelado As String
        Get
            Return m_AcuseCancelado
        End Get
        Set(ByVal value As String)
            m_AcuseCancelado = value
        End Set
    End Property


    Private m_ClaveCliente As String
    Public Property ClaveCliente As String
        Get
            Return m_ClaveCliente
        End Get
        Set(value As String)
            m_ClaveCliente = value
        End Set
    End Property

    Private m_IsProgramado As Boolean
    Public Property IsProgramado As Boolean
        Get
            Return m_IsProgramado
        End Get
        Set(value As Boolean)
            m_IsProgramado = value
        End Set
    End Property

    ''' <summary>
    ''' IsPaid is independent of PaidOn, Saldo, Liquidado and EstadoPagado. Setting it to True
    ''' neither fills PaidOn nor sets Saldo to zero.
    ''' </summary>
    Private m_isPaid As Boolean
    Public Property IsPaid As Boolean
        Get
            Return m_isPaid
        End Get
        Set(value As Boolean)
            m_isPaid = value
        End Set
    End Property

    ''' <summary>
    ''' Saldo and Liquidado are not set in the constructor. Being Decimal, both start at 0, and
    ''' neither is derived from Total.
    ''' </summary>
    Private m_Saldo As Decimal
    Public Property Saldo As Decimal
        Get
            Return m_Saldo
        End Get
        Set(value As Decimal)
            m_Saldo = value
        End Set
    End Property

    Private m_Liquidado As Decimal
    Public Property Liquidado As Decimal
        Get
            Return m_Liquidado
        End Get
        Set(value As Decimal)
            m_Liquidado = value
        End Set
    End Property

    Private m_PaidOn As Date
    Public Property PaidOn As Date
        Get
            Return m_PaidOn
        End Get
        Set(value As Date)
            m_PaidOn = value
        End Set
    End Property

    Private m_EmisorClave As String
    Private m_EmisorRFC As String
    Private m_EmisorName As String

    Public Property EmisorClave As String
        Get
            Return m_EmisorClave
        End Get
        Set(value As String)
            m_EmisorClave = value
        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so the property is Object. The setter converts any value with CType
    ''' to String: an Integer 123 is stored as "123", and Nothing stays Nothing. The getter returns
    ''' that string typed as Object, so callers must convert it before using it as text.
    ''' </summary>
    Public Property EmisorRFC
        Get
            Return m_EmisorRFC
        End Get
        Set(ByVal value)
            m_EmisorRFC = CType(value, String)
        End Set
    End Property
    ''' <summary>
    ''' Follows the same untyped pattern as EmisorRFC: the value is stored as a String through CType
    ''' and read back as Object.
    ''' </summary>
    Public Property EmisorName
        Get
            Return m_EmisorName
        End Get
        Set(ByVal value)
            m_EmisorName = CType(value, String)
        End Set
    End Property

    Public Property PrintRule As CLS_RuleInfo
        Get
            Return m_PRINtRULE
        End Get
        Set(ByVal value As CLS_RuleInfo)
            m_PRINtRULE = value
        End Set
    End Property


    ''' <summary>
    ''' The value is stored exactly as set, and ParseRfcString runs on every read. The text read
    ''' back can therefore differ from the text written, and reading costs a call each time.
    ''' </summary>
    Private m_receptorRFC As String
    Public Property ReceptorRfc As String
        Get
            Return MOD_Funciones.ParseRfcString(m_receptorRFC)
        End Get
        Set(ByVal value As String)
            m_receptorRFC = value
        End Set
    End Property

    Private m_receptorName As String
    Public Property ReceptorName As String
        Get
            Return m_receptorName
        End Get
        Set(ByVal value As String)
            m_receptorName = value
        End Set
    End Property
    Private m_receptorResponse As String
    Public Property ReceptorResponse As String
        Get
            Return m_receptorResponse
        End Get
        Set(ByVal value As String)
            m_receptorResponse = value
        End Set
    End Property

    Private m_Pedimento As String
    Public Property Pedimento As String
        Get
            Return m_Pedimento
        End Get
        Set(ByVal value As String)
            m_Pedimento = value
        End Set
    End Property

    ''' <summary>
    ''' The customs entry date is kept as a String, unlike the other dates. No date check happens,
    ''' and an unset value is an empty string rather than Date.MinValue.
    ''' </summary>
    Private m_FechaPedimento As String
    Public Property FechaPedimento As String
        Get
            Return m_FechaPedimento
        End Get
        Set(ByVal value As String)
            m_FechaPedimento = value
        End Set
    End Property

    Private m_Aduana As String
    Public Property Aduana As String
        Get
            Return m_Aduana
        End Get
        Set(ByVal value As String)
            m_Aduana = value
        End Set
    End Property

    ''' <summary>
    ''' Amounts are stored as given, and no setter recomputes another. Setting SubTotal to 100 and
    ''' Iva to 16 leaves Total at 0 until Total itself is set to 116.
    ''' </summary>
    Private m_subTotal As Decimal
    Public Property SubTotal As Decimal
        Get
            Return m_subTotal
        End Get
        Set(ByVal value As Decimal)
            m_subTotal = value
        End Set
    End Property

    Private m_descuento As Decimal
    Public Property Descuento As Decimal
        Get
            Return m_descuento
        End Get
        Set(ByVal value As Decimal)
            m_descuento = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor does not set TasaIVA; as a Decimal it starts at 0, so an unset rate looks
    ''' the same as a zero rate.
    ''' </summary>
    Private m_tasaIva As Decimal
    Public Property TasaIVA As Decimal
        Get
            Return m_tasaIva
        End Get
        Set(ByVal value As Decimal)
            m_tasaIva = value
        End Set
    End Property

    Private m_iva As Decimal
    Public Property Iva As Decimal
        Get
            Return m_iva
        End Get
        Set(ByVal value As Decimal)
            m_iva = value
        End Set
    End Property

    ''' <summary>
    ''' The withheld amounts IvaRetenido and IsrRetenido start at 0 and are stored separately from
    ''' Iva and Total.
    ''' </summary>
    Private m_ivaRetenido As Decimal
    Public Property IvaRetenido As Decimal
        Get
            Return m_ivaRetenido
        End Get
        Set(ByVal value As Decimal)
            m_ivaRetenido = value
        End Set
    End Property

    Private m_isrRetenido As Decimal
    Public Property IsrRetenido As Decimal
        Get
            Return m_isrRetenido
        End Get
        Set(ByVal value As Decimal)
            m_isrRetenido = value
        End Set
    End Property

    Private m_total As Decimal
    Public Property Total As Decimal
        Get
            Return m_total
        End Get
        Set(ByVal value As Decimal)
            m_total = value
        End Set
    End Property

    Private m_satReport As String
    Public Property SatReport As String
        Get
            Return m_satReport
        End Get
        Set(ByVal value As String)
            m_satReport = value
        End Set
    End Property

    Private m_NumeroControl As String
    Public Property NumeroControl As String
        Get
            Return m_NumeroControl
        End Get
        Set(ByVal value As String)
            m_NumeroControl = value
        End Set
    End Property

    Private m_NumeroOrden As String
    Public Property NumeroOrden As String
        Get
            Return m_NumeroOrden
        End Get
        Set(ByVal value As String)
            m_NumeroOrden = value
        End Set
    End Property

    Private m_NumeroRemision As String
    Public Property NumeroRemision As String
        Get
            Return m_NumeroRemision
        End Get
        Set(ByVal value As String)
            m_NumeroRemision = value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from its field m_BookId, and FieldName has no key for it, so it is
    ''' set only through this property.
    ''' </summary>
    Private m_BookId As Integer
    Public Property ComprobanteBookId As Integer
        Get
            Return m_BookId
        End Get
        Set(ByVal value As Integer)
            m_BookId = value
        End Set
    End Property

    Private m_AddendaBookId As Integer
    Private m_AddendaDocumentId As Integer

    Private m_IMPUESTOS As List(Of CLS_ImpuestoInfo)

    ''' <summary>
    ''' Starts at 0. The setter does not count up by itself, so a caller recording one more print
    ''' must read the value, add one and write it back.
    ''' </summary>
    Private m_Impresiones As Integer
    Public Property Impresiones As Integer
        Get
            Return m_Impresiones
        End Get
        Set(ByVal value As Integer)
            m_Impresiones = value
        End Set
    End Property


    ''' <summary>
    ''' The constructor does not set IsEspecial, and FieldName has no key for it; as a Boolean it
    ''' starts False.
    ''' </summary>
    Private m_IsEspecial As Boolean
    Public Property IsEspecial As Boolean
        Get
            Return m_IsEspecial
        End Get
        Set(ByVal value As Boolean)
            m_IsEspecial = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string, so an empty UUID together with FechaTimbrado at 1900-01-01
    ''' describes an instance that was never stamped.
    ''' </summary>
    Private m_UUID As String
    Public Property UUID As String
        Get
            Return m_UUID
        End Get
        Set(ByVal value As String)
            m_UUID = value
        End Set
    End Property

    Private m_FechaTimbrado As Date
    Public Property FechaTimbrado As Date
        Get
            Return m_FechaTimbrado
        End Get
        Set(ByVal value As Date)
            m_FechaTimbrado = value
        End Set
    End Property

    ''' <summary>
    ''' An auto-property untouched by the constructor, so EstatusSAT is Nothing until assigned. It
    ''' is not kept in step with EstatusCancelacion.
    ''' </summary>
    Public Property EstatusSAT As String

    Private m_SendToHub As Boolean
    Public Property SendToHub As Boolean
        Get
            Return m_SendToHub
        End Get
        Set(ByVal value As Boolean)
            m_SendToHub = value
        End Set
    End Property

    Private m_codeProject As String
    Public Property codeProject As String
        Get
            Return m_codeProject
        End Get
        Set(ByVal value As String)
            m_codeProject = value
        End Set
    End Property

    Private m_Moneda As String
    Public Property Moneda As String
        Get
            Return m_Moneda
        End Get
        Set(ByVal value As String)
            m_Moneda = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, not 1. An amount multiplied by it, for example 100 × 0, gives 0 until a real
    ''' rate is set.
    ''' </summary>
    Private m_Paridad As Decimal
    Public Property Paridad As Decimal
        Get
            Return m_Paridad
        End Get
        Set(ByVal value As Decimal)
            m_Paridad = value
        End Set
    End Property

    ''' <summary>
    ''' IsInZalrevik and IsValid are not set in the constructor; as Booleans both start False.
    ''' </summary>
    Private m_IsInZalrevik As Boolean
    Public Property IsInZalrevik As Boolean
        Get
            Return m_IsInZalrevik
        End Get
        Set(ByVal value As Boolean)
            m_IsInZalrevik = value
        End Set
    End Property

    Private m_IsValid As Boolean
    Public Property IsValid As Boolean
        Get
            Return m_IsValid
        End Get
        Set(ByVal value As Boolean)
            m_IsValid = value
        End Set
    End Property

    Private m_IsCancelledInZalrevik As Boolean
    Public Property IsCancelledInZalrevik As Boolean
        Get
            Return m_IsCancelledInZalrevik
        End Get
        Set(ByVal value As Boolean)
            m_IsCancelledInZalrevik = value
        End Set
    End Property

    Private m_PDFFile As String
    Public Property PDFFile As String
        Get
            Return m_PDFFile
        End Get
        Set(ByVal value As String)
            m_PDFFile = value
        End Set
    End Property

    Private m_TotalEnLetras As String
    Public Property TotalEnLetras As String
        Get
            Return m_TotalEnLetras
        End Get
        Set(ByVal value As String)
            m_TotalEnLetras = value
        End Set
    End Property

    Private m_CertificadoSAT As String
    Public Property CertificadoSAT As String
        Get
            Return m_CertificadoSAT
        End Get
        Set(ByVal value As String)
            m_CertificadoSAT = value
        End Set
    End Property

    Private m_TimbreDigital As String
    Public Property TimbreDigital As String
        Get
            Return m_TimbreDigital
        End Get
        Set(ByVal value As String)
            m_TimbreDigital = value
        End Set
    End Property

    Private m_ValInterna As String
    Public Property ValInterna As String
        Get
            Return m_ValInterna
        End Get
        Set(ByVal value As String)
            m_ValInterna = value
        End Set
    End Property

    Private m_Listanegra As String
    Public Property Listanegra As String
        Get
            Return m_Listanegra
        End Get
        Set(ByVal value As String)
            m_Listanegra = value
        End Set
    End Property

    Private m_Sucursal As String
    Public Property Sucursal As String
        Get
            Return m_Sucursal
        End Get
        Set(ByVal value As String)
            m_Sucursal = value
        End Set
    End Property
    ''' <summary>
    ''' The auto-properties in this block are not set by the constructor. FechaActualizacionSAT
    ''' starts at Date.MinValue, EstatusRelacion at False and LugarExpedicion at Nothing.
    ''' </summary>
    Public Property FechaActualizacionSAT As Date
    Public Property EstatusRelacion As Boolean
    Public Property LugarExpedicion As String
    ''' <summary>
    ''' EstadoPagado is an Integer that starts at 0. It is stored apart from IsPaid, so the two can
    ''' disagree.
    ''' </summary>
    Private m_EstadoPagado As Integer
    Public Property EstadoPagado As Integer
        Get
            Return m_EstadoPagado
        End Get
        Set(ByVal value As Integer)
            m_EstadoPagado = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at Ninguno and changes only through this setter. Setting it does not touch
    ''' IsCancelled, isCancelledSAT or EsCancelable.
    ''' </summary>
    Public Property EstatusCancelacion As eEstatusCancelacion

    ''' <summary>
    ''' PSECFDICAN is an Integer, while PSECFDI is a String; it starts at 0.
    ''' </summary>
    Public Property PSECFDICAN As Integer
    ''' <summary>
    ''' The constructor sets it to "0", so a new instance never reads Nothing here.
    ''' </summary>
    Public Property FolioCancelacion As String

    Private m_IDCliente As Integer
    Public Property IDCliente As Integer
        Get
            Return m_IDCliente
        End Get
        Set(ByVal value As Integer)
            m_IDCliente = value
        End Set
    End Property
    ''' <summary>
    ''' Not set in the constructor, so AgrupacionId starts at 0.
    ''' </summary>
    Public Property AgrupacionId As Integer

    Private m_OpearationIdRefacturado As Integer
    Public Property OpearationIdRefacturado As Integer
        Get
            Return m_OpearationIdRefacturado
        End Get
        Set(ByVal value As Integer)
            m_OpearationIdRefacturado = value
        End Set
    End Property


    ''' <summary>
    ''' The members take the implicit values 0 to 3, so a stored 2 reads back as
    ''' CANCELABLE_CON_ACEPTACION. NINGUNO, the zero value, is the default.
    ''' </summary>
    Public Enum eEsCancelable
        NINGUNO
        CANCELABLE_SIN_ACEPTACION
        CANCELABLE_CON_ACEPTACION
        NO_CANCELABLE
    End Enum

    ''' <summary>
    ''' Holds whether the receipt can be cancelled and how. It is stored independently of
    ''' EstatusCancelacion, so one describes cancellability and the other the current status, and
    ''' the two can disagree.
    ''' </summary>
    Private m_EsCancelable As eEsCancelable
    Public Property EsCancelable As eEsCancelable
        Get
            Return m_EsCancelable
        End Get
        Set(ByVal value As eEsCancelable)
            m_EsCancelable = value
        End Set
    End Property
    ''' <summary>
    ''' PeriodicidadSAT and Meses start as empty strings in the constructor.
    ''' </summary>
    Private m_PeriodicidadSAT As String
    Public Property PeriodicidadSAT As String
        Get
            Return m_PeriodicidadSAT
        End Get
        Set(ByVal value As String)
            m_PeriodicidadSAT = value
        End Set
    End Property

    Private m_Meses As String
    Public Property Meses As String
        Get
            Return m_Meses
        End Get
        Set(ByVal value As String)
            m_Meses = value
        End Set
    End Property

    ''' <summary>
    ''' Anio is an Integer while Meses is text; the year starts at 0.
    ''' </summary>
    Private m_Anio As Integer
    Public Property Anio As Integer
        Get
            Return m_Anio
        End Get
        Set(ByVal value As Integer)
            m_Anio = value
        End Set
    End Property

    ''' <summary>
    ''' Exportacion and FacAtrAdquirente start as empty strings in the constructor.
    ''' </summary>
    Private m_Exportacion As String
    Public Property Exportacion As String
        Get
            Return m_Exportacion
        End Get
        Set(ByVal value As String)
            m_Exportacion = value
        End Set
    End Property

    Private m_FacAtrAdquirente As String
    Public Property FacAtrAdquirente As String
        Get
            Return m_FacAtrAdquirente
        End Get
        Set(ByVal value As String)
            m_FacAtrAdquirente = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor does not set this field, so MotivoSAT is Nothing until a value is assigned.
    ''' </summary>
    Private m_MotivoSAT As String
    Public Property MotivoSAT As String
        Get
            Return m_MotivoSAT
        End Get
        Set(ByVal value As String)
            m_MotivoSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Not set in the constructor, so FolioSustitucion starts as Nothing, while FolioCancelacion
    ''' starts as "0". The two are stored independently.
    ''' </summary>
    Private m_FolioSustitucion As String
    Public Property FolioSustitucion As String
        Get
            Return m_FolioSustitucion
        End Get
        Set(ByVal value As String)
            m_FolioSustitucion = value
        End Set
    End Property

#End Region


End Class
