' Holds plain data records for invoicing settings: operation and relation types, addendas, print
' templates, print rules with their field conditions, and related documents. Each record nests a
' FieldName class whose constants give the external field name for a property, which can differ
' from the property name; for example, Id maps to NUM_DOC. Two of the records offer FindBy, which
' matches another instance on one text key only. The file ends with a report component that the
' report-source layer calls to build one report and to learn how that report is cached.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

''' <summary>
''' Operation type record; identity for FindBy is the description text alone, so Id and CFDType play
''' no part in matching.
''' </summary>
Public Class CLS_TipoOperacionInfo
    Public Property Id As Integer
    Public Property TypeDescription As String
    Public Property CFDType As Double

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        ''' <summary>
        ''' These constants have no As clause, so their type comes from the literal and they are
        ''' still String.
        ''' </summary>
        Public Const TypeDescription = "TypeDescription"
        Public Const CFDType = "CFDType"
    End Class

    ''' <summary>
    ''' Returns True when the other record's TypeDescription equals this one's. VB string equality
    ''' treats Nothing and "" as equal, so two records that both lack a description match each
    ''' other.
    ''' </summary>
    Public Function FindBy(TipoInfo As CLS_TipoOperacionInfo) As Boolean
        With TipoInfo
            If .TypeDescription = TypeDescription Then Return True
        End With
        Return False
    End Function
End Class

''' <summary>
''' Relation type record; FindBy matches on Code only, and Description and Note are carried along
''' unchanged.
''' </summary>
Public Class CLS_TipoRelacionInfo
    Public Property Id As Integer
    Public Property Code As String
    Public Property Description As String
    Public Property Note As String

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Code = "Code"
        Public Const Description = "Description"
        Public Const Note = "Note"
    End Class

    ''' <summary>
    ''' Matches when both Code values are equal under VB's = operator. Codes "01" and "01" match,
    ''' "01" and "1" do not, and Nothing matches "".
    ''' </summary>
    Public Function FindBy(TipoInfo As CLS_TipoRelacionInfo) As Boolean
        With TipoInfo
            If .Code = Code Then Return True
        End With
        Return False
    End Function
End Class

''' <summary>
''' Addenda settings for one party, keyed by Rfc, with the addenda text, an optional parsed XML
''' document, its file name, schema namespace and location, and integer ids for type, book, view and
''' complement.
''' </summary>
Public Class CLS_AddendaInfo
    Private m_ID As Integer
    Private m_RFC As String
    Private m_NombreComercial As String
    Private m_Addenda As String
    ''' <summary>
    ''' The constructor does not set this field, so it stays Nothing until a caller assigns a parsed
    ''' document.
    ''' </summary>
    Private m_AddendaXml As Xml.XmlDocument
    Private m_AddendaXmlFile As String
    Private m_AddendaType As Integer
    Private m_AddendaBookId As Integer
    Private m_AddendaViewId As Integer
    Private m_AddendaComplemento As Integer
    Private _IsAddendaGeneral As Boolean
    Private m_AddendaSchemaNamespace As String
    Private m_AddendaSchemaLocation As String
    Public Property Id() As Integer
        Get
            Return Me.m_ID
        End Get
        Set(ByVal Value As Integer)
            Me.m_ID = Value
        End Set
    End Property
    Public Property Rfc() As String
        Get
            Return Me.m_RFC
        End Get
        Set(ByVal Value As String)
            Me.m_RFC = Value
        End Set
    End Property
    Public Property NombreComercial() As String
        Get
            Return Me.m_NombreComercial
        End Get
        Set(ByVal Value As String)
            Me.m_NombreComercial = Value
        End Set
    End Property
    ''' <summary>
    ''' The Integer literal 0 is converted implicitly, so a new instance starts with the string "0",
    ''' not Nothing or "".
    ''' </summary>
    Public Property TipoComprobante As String = 0
    Public Property Addenda() As String
        Get
            Return Me.m_Addenda
        End Get
        Set(ByVal Value As String)
            Me.m_Addenda = Value
        End Set
    End Property

    Public Property AddendaXmlFile() As String
        Get
            Return Me.m_AddendaXmlFile
        End Get
        Set(ByVal Value As String)
            Me.m_AddendaXmlFile = Value
        End Set
    End Property

    Public Property AddendaXml() As Xml.XmlDocument
        Get
            Return Me.m_AddendaXml
        End Get
        Set(ByVal Value As Xml.XmlDocument)
            Me.m_AddendaXml = Value
        End Set
    End Property


    Public Property AddendaBookId() As Integer
        Get
            Return Me.m_AddendaBookId
        End Get
        Set(ByVal Value As Integer)
            Me.m_AddendaBookId = Value
        End Set
    End Property

    Public Property AddendaType() As Integer
        Get
            Return Me.m_AddendaType
        End Get
        Set(ByVal Value As Integer)
            Me.m_AddendaType = Value
        End Set
    End Property
    ''' <summary>
    ''' The property name has three d's. The matching FieldName constant is spelled AddendaViewId,
    ''' so code that maps by property name must use the spelling shown here.
    ''' </summary>
    Public Property AdddendaViewId() As Integer
        Get
            Return Me.m_AddendaViewId
        End Get
        Set(ByVal Value As Integer)
            Me.m_AddendaViewId = Value
        End Set
    End Property
    Public Property AddendaSchemaNamespace() As String
        Get
            Return Me.m_AddendaSchemaNamespace
        End Get
        Set(ByVal Value As String)
            Me.m_AddendaSchemaNamespace = Value
        End Set
    End Property
    Public Property AddendaSchemaLocation() As String
        Get
            Return Me.m_AddendaSchemaLocation
        End Get
        Set(ByVal Value As String)
            Me.m_AddendaSchemaLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is typed String but its backing field is Integer. Reading converts the number
    ''' to text, so 0 reads as "0". Writing converts the text to a number, so "5" stores 5, while
    ''' text that is not numeric throws InvalidCastException on assignment.
    ''' </summary>
    Public Property AddendaComplemento() As String
        Get
            Return Me.m_AddendaComplemento
        End Get
        Set(ByVal Value As String)
            Me.m_AddendaComplemento = Value
        End Set
    End Property
    Public Property IsAddendaGeneral() As Boolean
        Get
            Return Me._IsAddendaGeneral
        End Get
        Set(ByVal Value As Boolean)
            Me._IsAddendaGeneral = Value
        End Set
    End Property

    ''' <summary>
    ''' With None fixed at 0, each later member is one more than the previous, so the second member
    ''' is 1 and the last is 13.
    ''' </summary>
    Public Enum eAddenda
        None = 0
        DalvolioReverse
        DalvolioConsolidado
        DalvolioPieDeCamion
        Walmart
        Oxxo
        Comex
        Volkswagen
        Superneto
        Qualitas
        ArcelorMittal
        Wellario
        Liverpool
        AHMSA
    End Enum
    ''' <summary>
    ''' Sets every text field to "" so readers need not test for Nothing. AddendaType, AddendaBookId
    ''' and AdddendaViewId keep the Integer default of 0, and AddendaXml stays Nothing.
    ''' </summary>
    Public Sub New()
        Me.m_ID = 0
        Me.m_RFC = ""
        Me.m_NombreComercial = ""
        Me.m_Addenda = ""
        Me.m_AddendaXmlFile = ""
        Me.m_AddendaSchemaLocation = ""
        Me.m_AddendaSchemaNamespace = ""
        Me.m_AddendaComplemento = 0
        Me._IsAddendaGeneral = False
    End Sub
    ''' <summary>
    ''' Gives the display text "RFC - NombreComercial". With the constructor defaults this is " - ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0} - {1}", Rfc, NombreComercial)
    End Function
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Rfc As String = "RFC"
        Public Const NombreComercial As String = "NombreComercial"
        Public Const TipoComprobante = "TipoComprobante"
        Public Const AddendaXmlFile = "AddendaXmlFile"
        Public Const AddendaType As String = "AddendaType"
        Public Const AddendaBookId As String = "AddendaBookId"
        Public Const AddendaViewId As String = "AddendaViewId"
        Public Const AddendaNamespace As String = "AddendaNamespace"
        Public Const AddendaLocation As String = "AddendaLocation"
        Public Const AddendaComplemento As String = "AddendaComplemento"
        Public Const IsAddendaGeneral As String = "IsAddendaGeneral"
    End Class
End Class
''' <summary>
''' Print template record, identified by Id, naming a report and its type and carrying the report
''' content as text.
''' </summary>
Public Class CLS_PrintTemplateInfo

    Private m_ID As Integer
    Private m_Descripcion As String
    Private m_ReportName As String
    Private m_ReportType As String
    Private m_Report As String
    Public Property Id() As Integer
        Get
            Return Me.m_ID
        End Get
        Set(ByVal Value As Integer)
            Me.m_ID = Value
        End Set
    End Property
    Public Property Descripcion() As String
        Get
            Return Me.m_Descripcion
        End Get
        Set(ByVal Value As String)
            Me.m_Descripcion = Value
        End Set
    End Property
    Public Property ReportName() As String
        Get
            Return Me.m_ReportName
        End Get
        Set(ByVal Value As String)
            Me.m_ReportName = Value
        End Set
    End Property
    Public Property ReportType() As String
        Get
            Return Me.m_ReportType
        End Get
        Set(ByVal Value As String)
            Me.m_ReportType = Value
        End Set
    End Property
    Public Property Report() As String
        Get
            Return Me.m_Report
        End Get
        Set(ByVal Value As String)
            Me.m_Report = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts every text field at "" so that a template that was never filled still formats and
    ''' compares without null checks.
    ''' </summary>
    Public Sub New()
        Me.m_ID = 0
        Me.m_Descripcion = ""
        Me.m_ReportName = ""
        Me.m_ReportType = ""
        Me.m_Report = ""
    End Sub

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        ''' <summary>
        ''' Here the property and the external name differ: Descripcion is read and written under
        ''' "TemplateName".
        ''' </summary>
        Public Const Descripcion As String = "TemplateName"
        Public Const ReportName As String = "ReportName"
        Public Const ReportType As String = "ReportType"
        Public Const Report As String = "Report"
    End Class

End Class
''' <summary>
''' Print rule: which printer, which template, how many copies, and where it sits in order and
''' priority. It also owns a list of field/value conditions (Rules) and may hold the resolved
''' template object in PrintTemplate.
''' </summary>
Public Class CLS_RuleInfo

#Region "PROPIEDADES"

    Private m_Id As Integer
    Private m_Nombre As String
    Private m_PrinterName As String
    Private m_TemplateName As String
    Private m_TemplateId As Integer
    Private m_Copias As Integer
    Private m_Order As Integer
    Private m_Prioridad As Integer
    ''' <summary>
    ''' Starts as Nothing and is not set by the constructor, so a rule carries only TemplateId and
    ''' TemplateName until a caller attaches the template object.
    ''' </summary>
    Private mPrintTemplateInfo As CLS_PrintTemplateInfo = Nothing


    Public Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal Value As Integer)
            Me.m_Id = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return Me.m_Nombre
        End Get
        Set(ByVal Value As String)
            Me.m_Nombre = Value
        End Set
    End Property

    Public Property PrinterName() As String
        Get
            Return Me.m_PrinterName
        End Get
        Set(ByVal Value As String)

            Me.m_PrinterName = Value
        End Set
    End Property

    Public Property TemplateName() As String
        Get
            Return Me.m_TemplateName
        End Get
        Set(ByVal Value As String)
            Me.m_TemplateName = Value
        End Set
    End Property

    Public Property TemplateId() As Integer
        Get
            Return Me.m_TemplateId
        End Get
        Set(ByVal Value As Integer)
            Me.m_TemplateId = Value
        End Set
    End Property

    Public Property Copias() As Integer
        Get
            Return Me.m_Copias
        End Get
        Set(ByVal Value As Integer)
            Me.m_Copias = Value
        End Set
    End Property

    Public Property Orden() As Integer
        Get
            Return Me.m_Order
        End Get
        Set(ByVal Value As Integer)
            Me.m_Order = Value
        End Set
    End Property
    Public Property Prioridad() As Integer
        Get
            Return Me.m_Prioridad
        End Get
        Set(ByVal Value As Integer)
            Me.m_Prioridad = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' One condition of a rule: a field name paired with the value it is expected to hold, both
    ''' kept as text.
    ''' </summary>
    Public Class CLS_RuleFieldsInfo

#Region "PROPIEDADES"
        Private m_ID As Integer
        Private m_RuleFieldName As String
        Private m_RuleFieldValue As String
        Public Property Id() As Integer
            Get
                Return Me.m_ID
            End Get
            Set(ByVal Value As Integer)
                Me.m_ID = Value
            End Set
        End Property
        Public Property RuleFieldName() As String
            Get
                Return Me.m_RuleFieldName
            End Get
            Set(ByVal Value As String)
                Me.m_RuleFieldName = Value
            End Set
        End Property
        Public Property RuleFieldValue() As String
            Get
                Return Me.m_RuleFieldValue
            End Get
            Set(ByVal Value As String)
                Me.m_RuleFieldValue = Value
            End Set
        End Property
#End Region
        ''' <summary>
        ''' Empty strings as defaults let a new condition be compared or displayed before it is
        ''' filled.
        ''' </summary>
        Public Sub New()
            Me.m_ID = 0
            Me.m_RuleFieldName = ""
            Me.m_RuleFieldValue = ""
        End Sub
        Public Class FieldName
            ''' <summary>
            ''' Both constants name external fields, "FieldName" and "FieldValue", not the
            ''' properties. RuleFieldValue is exposed through the constant FieldValue.
            ''' </summary>
            Public Const RuleFieldName As String = "FieldName"
            Public Const FieldValue As String = "FieldValue"
        End Class

    End Class

    ''' <summary>
    ''' Exposes the same list instance the rule holds, so adding to Rules changes this rule
    ''' directly. Assigning replaces the whole list, and assigning Nothing leaves the rule without
    ''' one.
    ''' </summary>
    Public Property Rules As List(Of CLS_RuleFieldsInfo)
        Get
            Return Me.mFIELDS
        End Get
        Set(value As List(Of CLS_RuleFieldsInfo))
            Me.mFIELDS = value
        End Set
    End Property

    Public Property PrintTemplate() As CLS_PrintTemplateInfo
        Get
            Return mPrintTemplateInfo
        End Get
        Set(ByVal Value As CLS_PrintTemplateInfo)
            Me.mPrintTemplateInfo = Value
        End Set
    End Property

#Region "METODOS"

    ''' <summary>
    ''' The field is declared after the properties that use it. Member order does not matter in VB,
    ''' and the constructor fills it before any access.
    ''' </summary>
    Private mFIELDS As List(Of CLS_RuleFieldsInfo)

    ''' <summary>
    ''' Defaults are chosen so a fresh rule is usable: one copy, order 1, priority 0, and an empty
    ''' condition list ready for Add instead of Nothing.
    ''' </summary>
    Public Sub New()

        Me.m_Id = 0
        Me.m_Nombre = ""
        Me.m_PrinterName = ""
        Me.m_TemplateName = ""
        Me.m_TemplateId = 0
        Me.m_Copias = 1
        Me.m_Order = 1
        Me.m_Prioridad = 0

        Me.mFIELDS = New List(Of CLS_RuleFieldsInfo)

    End Sub

#End Region

    Public Class FieldName
        Public Const Id As String = "num_doc"
        ''' <summary>
        ''' Several external names differ from the property names: Nombre is RuleName, Copias is
        ''' Copies and Orden is OrderRule.
        ''' </summary>
        Public Const RuleName As String = "RuleName"
        Public Const PrinterName As String = "PrinterName"
        Public Const TemplateId As String = "TemplateId"
        Public Const Copies As String = "Copies"
        Public Const Orden As String = "OrderRule"
        Public Const Prioridad As String = "Prioridad"
    End Class

End Class
''' <summary>
''' Flat record for a document related to the one being issued, with its folio, dates, receiver,
''' amounts, UUID, currency, the ids of the related operation, and the relation type and amount.
''' </summary>
Public Class CLS_DocumentoRelacionInfo
    Public Property Id As Integer
    Public Property ComprobanteBookId As Double
    Public Property ComprobanteId As Double
    Public Property FolioSeries As String
    Public Property FolioNumber As String
    Public Property InvoiceDate As Date
    Public Property ReceptorRFC As String
    Public Property ReceptorName As String
    Public Property SubTotal As Double
    Public Property IVA As Double
    Public Property Total As Double
    Public Property UUID As String
    Public Property FechaTimbrado As Date
    Public Property Moneda As String
    Public Property Paridad As Double
    Public Property OperationBookId As Double
    Public Property OperationId As Double
    Public Property TipoRelacion As String
    Public Property Monto As Double
    Public Property IsGenerated As Double
    ''' <summary>
    ''' What is still owed on the related invoice (its balance in the ledger), filled by the screen; not stored.
    ''' </summary>
    Public Property Saldo As Double
    Public Class FieldName
        ''' <summary>
        ''' Every other constant repeats its property name exactly; only Id is read and written
        ''' under a different name.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const ComprobanteBookId = "ComprobanteBookId"
        Public Const ComprobanteId = "ComprobanteId"
        Public Const FolioSeries = "FolioSeries"
        Public Const FolioNumber = "FolioNumber"
        Public Const InvoiceDate = "InvoiceDate"
        Public Const ReceptorRFC = "ReceptorRFC"
        Public Const ReceptorName = "ReceptorName"
        Public Const SubTotal = "SubTotal"
        Public Const IVA = "IVA"
        Public Const Total = "Total"
        Public Const UUID = "UUID"
        Public Const FechaTimbrado = "FechaTimbrado"
        Public Const Moneda = "Moneda"
        Public Const Paridad = "Paridad"
        Public Const OperationBookId = "OperationBookId"
        Public Const OperationId = "OperationId"
        Public Const TipoRelacion = "TipoRelacion"
        Public Const Monto = "Monto"
        Public Const IsGenerated = "IsGenerated"
    End Class
End Class

''' <summary>
''' Carries a product key and its description. Both start as Nothing because there is no constructor
''' to set them.
''' </summary>
Public Class CLS_RenvovikOnQDetalleInfo
    Public Property ClaveProducto() As String
        Get
            Return Me.m_ClaveProducto
        End Get
        Set(ByVal Value As String)
            Me.m_ClaveProducto = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me.m_Descripcion
        End Get
        Set(ByVal Value As String)
            Me.m_Descripcion = Value
        End Set
    End Property

    Private m_ClaveProducto As String
    Private m_Descripcion As String

End Class

Public Class ListaLicenciasInfo
    ''' <summary>
    ''' Constants in this nested class are read as ListaLicenciasInfo.Licencias.&lt;name&gt; and
    ''' need no instance.
    ''' </summary>
    Public Class Licencias
        Public Const LOasis = "XXXX-XXXX-XXXX-XXXX"
    End Class
End Class

Public Class StatusCobranzaInfo
End Class

''' <summary>
''' The ToolboxBitmap overload taking a type looks for the "report.bmp" resource in the assembly
''' that defines ExportOptions.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(ExportOptions), "report.bmp")>
Public Class CachedConsecutivodeFacturas_04 : Inherits System.ComponentModel.Component : Implements ICachedReport

    ''' <summary>
    ''' Always reports the report as cacheable. The setter discards what it is given, so callers
    ''' cannot turn caching off through this property.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always False, meaning database logon details are not shared through the cache. Assignments
    ''' are ignored.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' The timeout is always the library default. The setter has no effect, so a different timeout
    ''' needs an override in a subclass.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As System.TimeSpan)

        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh report instance on each call and gives it this component's Site. The report
    ''' then belongs to the same container as the component, which lets designer or host services
    ''' reach it.
    ''' </summary>
    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As New ConsecutivodeFacturas_04
        rpt.Site = Me.Site
        Return rpt
    End Function

    ''' <summary>
    ''' Receives the request context that could vary the key. Returning Nothing adds no custom key,
    ''' so caching relies on the report source's own keying.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey

        Return Nothing

    End Function


End Class
