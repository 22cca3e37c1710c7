' Holds one set of runtime settings as plain fields behind get/set properties: working
' directories, mail addresses, print and automatic-mail switches for facturas, notas and pagos,
' copy and attempt counts, the interface, import and feedback selectors, a text encoding choice
' and database connection fields. The constructor gives most settings a starting value. The
' setters store whatever they receive without checks, so any range or consistency rule has to be
' enforced by the code that fills the object. The nested enums define the allowed selector values.
' The nested FieldName class pairs many of the properties with a string name, for example Id with
' num_doc.
Imports System.Text

Public Class CLS_ConfiguracionInfo

#Region " Class Member Declarations "
    Private m_ID As Integer
    Private m_moduleName As String
    Private m_ApplicationDirectory As String
    Private m_InputDirectory As String
    Private m_OutputDirectory As String
    Private m_TempDirectory As String
    Private m_DefaultMail As String
    Private m_ErrorMailAdmon As String
    ''' <summary>
    ''' Starts at 1 in the constructor. The setter accepts any Integer, including 0 or negative
    ''' values.
    ''' </summary>
    Private m_Attemps As Integer
    ''' <summary>
    ''' Both copy counts start at 2, and like every setter in this class they store any Integer
    ''' unchecked.
    ''' </summary>
    Private m_NumberOfCopiesFactura As Integer
    Private m_NumberOfCopiesNotas As Integer
    Private m_PrinterNameFacturas As String
    ''' <summary>
    ''' The constructor never assigns this field, so unlike the other printer names it reads back as
    ''' Nothing until set. A VB = comparison with "" still matches Nothing, but calling a string
    ''' method on it throws NullReferenceException.
    ''' </summary>
    Private m_PrinterNameFacturasAux As String
    Private m_PrinterNameNotas As String
    Private m_AutomaticSendToPrinterFactura As Boolean
    Private m_AutomaticSendToPrinterNota As Boolean
    Private m_AutomaticSendToMailFactura As Boolean
    Private m_AutomaticSendToMailNota As Boolean
    Private m_AutoStart As Boolean
    Private m_AutomaticSendToPrinterPagos As Boolean
    Private m_AutomaticSendToMailPagos As Boolean
    Private m_MessageToClient As String
    Private m_SucursalPrefix As String
    Private m_InterfaseType As eInterfaseType
    ''' <summary>
    ''' ImportProcess and FeedBackProcess are not assigned in the constructor, so they start at
    ''' their enums' zero member, None. InterfaseType is set explicitly to File.
    ''' </summary>
    Private m_ImportProcess As eImportProcess
    Private m_FeedBackProcess As eFeedBackProcess
    ''' <summary>
    ''' Backs the Encoding property and starts as ASCII (1), not _Default (0).
    ''' </summary>
    Private m_eEncodingType As eEncodingType

    ''' <summary>
    ''' The company RFC and the five database fields all start as empty strings and have no constant
    ''' in FieldName, so they are the settings this class does not pair with a stored name.
    ''' </summary>
    Private _RfcCompany As String
    Private _ServerDatabase As String
    Private _UserDatabase As String
    Private _PassDatabase As String
    Private _FacturakDatabase As String
    Private _SucursalDatabase As String
    Private m_AutoSaveClients As Boolean
    Private _AutoSaveProducts As Boolean
    ''' <summary>
    ''' Not assigned in the constructor, so it starts False by Boolean default, the same value the
    ''' other switches receive explicitly.
    ''' </summary>
    Private _AutoPrintPreInvoice As Boolean
    Private m_SavePrePago As Boolean
#End Region

#Region " Constructors "
    '-------------------------------------------------------------------------------
    Public Sub New()
        ' After construction every directory, mail and message string is empty rather than
        ' Nothing, and every automatic print and mail switch is False.
        m_ID = 0
        m_moduleName = ""
        m_ApplicationDirectory = ""
        m_InputDirectory = ""
        m_OutputDirectory = ""
        m_TempDirectory = ""
        m_DefaultMail = ""
        m_ErrorMailAdmon = ""
        m_NumberOfCopiesFactura = 2
        m_NumberOfCopiesNotas = 2
        m_Attemps = 1
        m_PrinterNameFacturas = ""
        m_PrinterNameNotas = ""
        m_AutomaticSendToPrinterFactura = False
        m_AutomaticSendToPrinterNota = False
        m_AutomaticSendToMailFactura = False
        m_AutomaticSendToMailNota = False
        m_AutoStart = False
        m_MessageToClient = ""
        m_SucursalPrefix = ""
        m_InterfaseType = eInterfaseType.File
        m_eEncodingType = eEncodingType.ASCII
        m_AutoSaveClients = False
        _AutoSaveProducts = False

        _RfcCompany = ""
        _ServerDatabase = ""
        _UserDatabase = ""
        _PassDatabase = ""
        _FacturakDatabase = ""
        _SucursalDatabase = ""
        m_AutomaticSendToMailPagos = False
        m_AutomaticSendToPrinterPagos = False
        m_SavePrePago = False
    End Sub
#End Region

#Region " Class Property Declarations "
    ''' <summary>
    ''' ModuleName, ApplicationDirectory and SucursalPrefix, like the database fields, have no
    ''' FieldName constant.
    ''' </summary>
    Public Property ModuleName() As String
        Get
            Return m_moduleName
        End Get
        Set(ByVal value As String)
            m_moduleName = value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    Public Property ApplicationDirectory() As String
        Get
            Return m_ApplicationDirectory
        End Get
        Set(ByVal Value As String)
            m_ApplicationDirectory = Value
        End Set
    End Property

    Public Property InputDirectory() As String
        Get
            Return m_InputDirectory
        End Get
        Set(ByVal Value As String)
            m_InputDirectory = Value
        End Set
    End Property

    Public Property OutputDirectory() As String
        Get
            Return m_OutputDirectory
        End Get
        Set(ByVal Value As String)
            m_OutputDirectory = Value
        End Set
    End Property

    Public Property TempDirectory() As String
        Get
            Return m_TempDirectory
        End Get
        Set(ByVal Value As String)
            m_TempDirectory = Value
        End Set
    End Property

    Public Property DefaultMail() As String
        Get
            Return m_DefaultMail
        End Get
        Set(ByVal Value As String)
            m_DefaultMail = Value
        End Set
    End Property

    Public Property ErrorMailAdmon() As String
        Get
            Return m_ErrorMailAdmon
        End Get
        Set(ByVal Value As String)
            m_ErrorMailAdmon = Value
        End Set
    End Property

    Public Property NumberOfCopiesFactura() As Integer
        Get
            Return m_NumberOfCopiesFactura
        End Get
        Set(ByVal Value As Integer)
            m_NumberOfCopiesFactura = Value
        End Set
    End Property

    Public Property NumberOfCopiesNotas() As Integer
        Get
            Return m_NumberOfCopiesNotas
        End Get
        Set(ByVal Value As Integer)
            m_NumberOfCopiesNotas = Value
        End Set
    End Property

    Public Property Attemps() As Integer
        Get
            Return m_Attemps
        End Get
        Set(ByVal Value As Integer)
            m_Attemps = Value
        End Set
    End Property

    Public Property PrinterNameFacturas() As String
        Get
            Return m_PrinterNameFacturas
        End Get
        Set(ByVal Value As String)
            m_PrinterNameFacturas = Value
        End Set
    End Property

    Public Property PrinterNameFacturasAux() As String
        Get
            Return m_PrinterNameFacturasAux
        End Get
        Set(ByVal Value As String)
            m_PrinterNameFacturasAux = Value
        End Set
    End Property

    Public Property PrinterNameNotas() As String
        Get
            Return m_PrinterNameNotas
        End Get
        Set(ByVal Value As String)
            m_PrinterNameNotas = Value
        End Set
    End Property

    Public Property AutomaticSendToPrinterFactura() As Boolean
        Get
            Return m_AutomaticSendToPrinterFactura
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToPrinterFactura = Value
        End Set
    End Property

    Public Property AutomaticSendToPrinterNota() As Boolean
        Get
            Return m_AutomaticSendToPrinterNota
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToPrinterNota = Value
        End Set
    End Property

    Public Property AutomaticSendToMailFactura() As Boolean
        Get
            Return m_AutomaticSendToMailFactura
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToMailFactura = Value
        End Set
    End Property

    Public Property AutomaticSendToMailNota() As Boolean
        Get
            Return m_AutomaticSendToMailNota
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToMailNota = Value
        End Set
    End Property

    Public Property AutoStart() As Boolean
        Get
            Return m_AutoStart
        End Get
        Set(ByVal Value As Boolean)
            m_AutoStart = Value
        End Set
    End Property

    Public Property MessageToClient() As String
        Get
            Return m_MessageToClient
        End Get
        Set(ByVal Value As String)
            m_MessageToClient = Value
        End Set
    End Property

    Public Property SucursalPrefix() As String
        Get
            Return m_SucursalPrefix
        End Get
        Set(ByVal Value As String)
            m_SucursalPrefix = Value
        End Set
    End Property

    Public Property AutoSaveClients() As Boolean
        Get
            Return m_AutoSaveClients
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSaveClients = Value
        End Set
    End Property

    Public Property AutoSaveProducts() As Boolean
        Get
            Return _AutoSaveProducts
        End Get
        Set(ByVal Value As Boolean)
            _AutoSaveProducts = Value
        End Set
    End Property

    Public Property AutoPrintPreInvoice() As Boolean
        Get
            Return _AutoPrintPreInvoice
        End Get
        Set(ByVal Value As Boolean)
            _AutoPrintPreInvoice = Value
        End Set
    End Property

    ''' <summary>
    ''' Any eInterfaseType value is stored as given. Because VB allows an Integer cast into an enum,
    ''' a value outside 0 to 4 can also end up here.
    ''' </summary>
    Public Property InterfaseType() As eInterfaseType
        Get
            Return m_InterfaseType
        End Get
        Set(ByVal Value As eInterfaseType)
            m_InterfaseType = Value
        End Set
    End Property

    Public Property ImportProcess() As eImportProcess
        Get
            Return m_ImportProcess
        End Get
        Set(ByVal Value As eImportProcess)
            m_ImportProcess = Value
        End Set
    End Property

    Public Property FeedBackProcess() As eFeedBackProcess
        Get
            Return m_FeedBackProcess
        End Get
        Set(ByVal Value As eFeedBackProcess)
            m_FeedBackProcess = Value
        End Set
    End Property

    Public Property RfcCompany() As String
        Get
            Return _RfcCompany
        End Get
        Set(ByVal Value As String)
            _RfcCompany = Value
        End Set
    End Property
    Public Property ServerDatabase() As String
        Get
            Return _ServerDatabase
        End Get
        Set(ByVal Value As String)
            _ServerDatabase = Value
        End Set
    End Property
    Public Property UserDatabase() As String
        Get
            Return _UserDatabase
        End Get
        Set(ByVal Value As String)
            _UserDatabase = Value
        End Set
    End Property
    Public Property PassDatabase() As String
        Get
            Return _PassDatabase
        End Get
        Set(ByVal Value As String)
            _PassDatabase = Value
        End Set
    End Property
    Public Property FacturakDatabase() As String
        Get
            Return _FacturakDatabase
        End Get
        Set(ByVal Value As String)
            _FacturakDatabase = Value
        End Set
    End Property
    Public Property SucursalDatabase() As String
        Get
            Return _SucursalDatabase
        End Get
        Set(ByVal Value As String)
            _SucursalDatabase = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is named Encoding but typed as the nested eEncodingType enum, not
    ''' System.Text.Encoding. Nothing in this class turns the enum into an encoding instance.
    ''' </summary>
    Public Property Encoding() As eEncodingType
        Get
            Return m_eEncodingType
        End Get
        Set(ByVal Value As eEncodingType)
            m_eEncodingType = Value
        End Set
    End Property


    Public Property AutomaticSendToPrinterPagos() As Boolean
        Get
            Return m_AutomaticSendToPrinterPagos
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToPrinterPagos = Value
        End Set
    End Property
    Public Property AutomaticSendToMailPagos() As Boolean
        Get
            Return m_AutomaticSendToMailPagos
        End Get
        Set(ByVal Value As Boolean)
            m_AutomaticSendToMailPagos = Value
        End Set
    End Property
    Public Property SavePrepago() As Boolean
        Get
            Return m_SavePrePago
        End Get
        Set(ByVal Value As Boolean)
            m_SavePrePago = Value
        End Set
    End Property
#End Region

#Region " Class Auxiliar Declarations "

    ''' <summary>
    ''' Values are fixed explicitly from 0 to 4, so reordering members keeps each number. File, 0,
    ''' is the value the constructor sets.
    ''' </summary>
    Public Enum eInterfaseType
        File = 0
        GenericSQL = 1
        Soldenia = 2
        MultiEmpresa = 3
        SendAddenda = 4
    End Enum

    ''' <summary>
    ''' Explicit values run 0 to 3, and the constructor picks ASCII (1) rather than the zero member.
    ''' </summary>
    Public Enum eEncodingType
        _Default = 0
        ASCII = 1
        UTF7 = 2
        UTF8 = 3
    End Enum

    ''' <summary>
    ''' The members are fixed at 0 and 1. [DEFAULT] is written in brackets so the keyword can be
    ''' used as a member name.
    ''' </summary>
    Public Enum eInterfaseModule
        [DEFAULT] = 0
        CARTA_PORTE = 1
    End Enum

    ''' <summary>
    ''' No values are given, so VB numbers members from 0 in declaration order: None is 0, the next
    ''' member is 1 and the last is 32. Any saved numeric value therefore depends on this order, and
    ''' inserting a member anywhere but the end renumbers every member after it.
    ''' </summary>
    Public Enum eImportProcess
        None
        SAPB1_To_Facturak
        XMLAlleTix_To_Facturak
        IxlaRa_To_Facturak
        GenericFiles_To_Facturak
        DBFContpaqAdminPaq_To_Facturak
        Tactica_To_Facturak
        AccessBrarara_To_Facturak
        XMLOperaQR_To_Facturak
        JaltaNor_To_Facturak
        XMLHotelQuariLin_To_Facturak
        ZalviTor_To_Facturak
        PDFHolidayInn_To_Facturak
        DradaLins_To_Facturak
        MelvaTra2012_To_Facturak
        PelriVia_To_Facturak
        AlmacenDeDrogasSales_To_Facturak
        XmlCFD_To_Facturak
        XmlCFDI_To_Facturak
        GenericStoreProcedure_To_Facturak
        XMLOrthodontics_To_Facturak
        PDFAlleTix_To_Facturak
        ZenroZo_To_Facturak
        GrupoVelbeRo_To_Facturak
        BriroRel_To_Facturak
        AlmacenDeDrogas_To_Facturak
        Fenmeren_To_Facturak
        VelrazoSAP_To_Facturak
        Veldavik_To_Facturak
        TordeLix_To_Facturak
        WelrolorRegia_To_Facturak
        DraroTro_To_Facturak
        SeldaRixSales_To_Facturak
    End Enum

    ''' <summary>
    ''' Also implicitly numbered, with None at 0 and the last member at 7, so the same rule holds:
    ''' append new members at the end to keep existing numbers.
    ''' </summary>
    Public Enum eFeedBackProcess
        None
        Facturak_To_SAPB1
        Facturak_To_Fenrero
        Facturak_To_GrupoDalmelio
        Facturak_To_SimpleDirectory
        Facturak_To_MsDynamicsGP
        Facturak_To_VelrazoSAP
        Facturak_To_Welrolor
    End Enum

    ''' <summary>
    ''' Holds one string constant per setting name, and nothing in this class reads them. Most names
    ''' differ from their property names, for example NumberOfCopiesFactura pairs with NumCopias and
    ''' AutoStart with AutoIniciar, so each must be matched literally.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Id pairs with num_doc, while Code (Clave) has no matching property in this class.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Code As String = "Clave"
        Public Const InputDirectory As String = "DirEntrada"
        Public Const OutputDirectory As String = "DirSalida"
        Public Const TempDirectory As String = "DirTemporal"
        Public Const DefaultMail As String = "EmailDefault"
        Public Const ErrorMailAdmon As String = "ErrorMailAdmon"
        Public Const MessageToClient As String = "MensajeCliente"
        Public Const AutomaticSendToMailFactura As String = "CorreoEnvioAuto"
        Public Const AutomaticSendToMailNota As String = "CorreoEnvioNotaAuto"
        Public Const AutomaticSendToPrinterFactura As String = "ImpresionAuto"
        Public Const PrinterNameFacturas As String = "Impresora"
        ''' <summary>
        ''' This constant is called PrinterAux, not PrinterNameFacturasAux, so searching by the
        ''' property name will not find it.
        ''' </summary>
        Public Const PrinterAux As String = "ImpresoraAux"
        ''' <summary>
        ''' The factura and nota copy counts use differently formed names, NumCopias and NoCopiasNC,
        ''' with no shared pattern to derive one from the other.
        ''' </summary>
        Public Const NumberOfCopiesFactura As String = "NumCopias"
        Public Const AutomaticSendToPrinterNota As String = "ImpresionAutoNC"
        Public Const PrinterNameNotas As String = "ImpresoraNC"
        Public Const NumberOfCopiesNotas As String = "NoCopiasNC"
        Public Const AutoStart As String = "AutoIniciar"
        Public Const InterfaseType As String = "InterfaseType"
        Public Const ImportProcess As String = "ImportProcess"
        Public Const FeedBackProcess As String = "FeedBackProcess"
        Public Const AutoSaveClients As String = "AutoSaveClients"
        Public Const AutoSaveProducts As String = "AutoSaveProducts"
        Public Const AutoPrintPreInvoice As String = "AutoPrintPreInvoice"
        Public Const Encoding As String = "Encoding"
        Public Const Attemps As String = "Attemps"
        Public Const AutomaticSendToPrinterPagos As String = "ImpresionAutoPagos"
        Public Const AutomaticSendToMailPagos As String = "CorreoEnvioPagosAuto"
        Public Const SavePrePago As String = "SavePrePago"
    End Class
#End Region

End Class
