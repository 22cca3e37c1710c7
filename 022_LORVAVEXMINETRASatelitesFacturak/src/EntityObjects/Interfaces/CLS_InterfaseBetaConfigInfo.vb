' Holds one configuration: the AutoStart and CloseWhenFinish flags, the import, processed and
' default paths, how processed items are ordered, result-mail options, and a list of companies,
' each with RFC, name and directory. The constructor sets every value except OrdenarProcesadosPor,
' which therefore stays at its first member, RFC. FieldName has keys for the scalar settings,
' including AllowExtraData, which no property here carries, but none for DefaultPath or Companies.
Imports System.Xml.Serialization

Namespace EntityObjects.Interfaces

Public Class CLS_InterfaseBetaConfigInfo

    ''' <summary>
    ''' Members take the values 0 to 3 in the order written, from RFC 0 to Año 3, so inserting or
    ''' reordering members shifts these numbers.
    ''' </summary>
    Public Enum eOrdenarProcesadosPor
        RFC
        Nombre
        AñoMes
        Año
    End Enum

    Public Property Id As Integer
    Public Property AutoStart As Boolean
    Public Property CloseWhenFinish As Boolean
    Public Property ImportPath As String
    Public Property ProcessedPath As String

    Public Property OrdenarProcesadosPor As eOrdenarProcesadosPor

    Public Property SendResultEmail As Boolean
    Public Property EmailForResults As String
    Public Property SendResultsToSuppliers As Boolean
    Private m_DefaultPath As String
    Public Property DefaultPath() As String
        Get
            Return m_DefaultPath
        End Get
        Set(ByVal Value As String)
            m_DefaultPath = Value
        End Set
    End Property

    Protected m_COMPANIES As List(Of CLS_InterfaseBetaConfigInfo.Company)
    Public Property Companies As List(Of CLS_InterfaseBetaConfigInfo.Company)
        Get
            Return m_COMPANIES
        End Get
        Set(ByVal value As List(Of CLS_InterfaseBetaConfigInfo.Company))
            m_COMPANIES = value
        End Set
    End Property
    ''' <summary>
    ''' Company is a value type, so Companies(i) returns a copy and a field cannot be set in place
    ''' through the list; replace the whole element instead.
    ''' </summary>
    Public Structure Company
        Public Id As Integer
        Public RFC As String
        Public Nombre As String
        Public Directorio As String
    End Structure

    Public Sub New()

        Id = 0
        AutoStart = False
        ' CloseWhenFinish and SendResultsToSuppliers are the only flags that start True.
        CloseWhenFinish = True
        ImportPath = String.Empty
        ProcessedPath = String.Empty
        DefaultPath = String.Empty
        EmailForResults = String.Empty
        SendResultEmail = False
        SendResultsToSuppliers = True
        AttachResultFile = False
        ' A new instance starts with an empty list, so companies can be added at once without
        ' assigning Companies first.
        m_COMPANIES = New List(Of CLS_InterfaseBetaConfigInfo.Company)

    End Sub


    Public Class FieldName
        ''' <summary>
        ''' The key is upper-case NUM_DOC here, while CLS_ConcentradorInfo and
        ''' CLS_InterfaseBrararaInfo use num_doc.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const AutoStart As String = "AutoStart"
        Public Const CloseWhenFinish As String = "CloseWhenFinish"
        Public Const SendResultEmail As String = "SendResultEmail"
        Public Const EmailForResults As String = "EmailForResults"
        Public Const SendResultsToSuppliers As String = "SendResultsToSuppliers"
        Public Const ImportPath As String = "ImportPath"
        Public Const ProcessedPath As String = "ProcessedPath"
        Public Const OrdenarProcesadosPor As String = "OrdenarProcesadosPor"
        Public Const AllowExtraData As String = "AllowExtraData"
        Public Const AttachResultFile As String = "AttachResultFile"
    End Class

    Public Property AttachResultFile As Boolean


End Class
End Namespace
