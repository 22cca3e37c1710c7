' Holds the program's general settings as one in-memory object: import folder paths, a date type,
' tax-account codes, tax-display flags, the import source, per-entity auto-import switches, an
' external project link, an export name format and a status-validation flag. The nested
' DataBaseFieldName constants give the column name for each setting, so a loader can read a row by
' name and copy each value into the matching property. The class does no reading, validation or
' defaulting itself, so every member keeps its type's default until a caller sets it.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Entity

Public Class CLS_GeneralConfigInfo

    Private m_Id As Int32

    Private m_TipoFecha As String

    Private m_ImportXmlPath As String

    Private m_ProcesedPath As String

    Private m_ImportErrorPath As String

    ''' <summary>
    ''' Assigns nothing, so strings start as Nothing, Id and ImportSource start at 0, and each
    ''' Boolean flag starts as False.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Column names used to map a settings row to this class; a renamed table column must be
    ''' renamed here too, because callers look values up by these exact strings.
    ''' </summary>
    Public Class DataBaseFieldName


        ''' <summary>
        ''' Id is read from the Num_Doc column, not from a column called Id.
        ''' </summary>
        Public Const Id As String = "Num_Doc"


        Public Const ImportXmlPath As String = "ImportXmlPath"


        ''' <summary>
        ''' The property is ImportProcesedPath, but the column and backing field use ProcesedPath;
        ''' both spellings must stay as they are to keep matching.
        ''' </summary>
        Public Const ImportProcesedPath As String = "ProcesedPath"


        Public Const ImportErrorPath As String = "ImportErrorPath"

        Public Const CtaIvaXPagar As String = "CtaIvaXPagar"

        Public Const CtaIvaXCobrar As String = "CtaIvaXCobrar"

        Public Const TipoFecha As String = "TipoFecha"

        Public Const MostrarImpuestosSum As String = "MostrarImpuestosSum"

        Public Const MostrarImpuestosDet As String = "MostrarImpuestosDet"

        Public Const MostrarImpuestos As String = "MostrarImpuestos"

        Public Const ImportSource As String = "ImportSource"

        ''' <summary>
        ''' The auto-import constants use lower-camel column names that differ from their property
        ''' names, e.g. AutoImportClient reads importClient and AutoImportProducts reads
        ''' importProduct.
        ''' </summary>
        Public Const AutoImportClient As String = "importClient"

        Public Const AutoImportSupplier As String = "importSupplier"

        Public Const AutoImportTrabajador As String = "importTrabajador"

        Public Const AutoImportProducts As String = "importProduct"

        Public Const AutoImportSupplierProducts As String = "importSupplierProduct"

        Public Const AutoImportTrabajadorProducts As String = "importTrabajadorProduct"


        Public Const ImportarEspirit As String = "ImportarEspirit"

        Public Const IDProyEspirit As String = "IDProyEspirit"

        Public Const ExportNameFormat As String = "ExportNameFormat"

        Public Const ValidarEstatusSAT As String = "ValidarEstatusSAT"

    End Class

    ''' <summary>
    ''' Named codes for the import origin: 0 for XML and 1 for the standard text format.
    ''' </summary>
    Public Enum OriginImportSource
        XML = 0
        TXT_Estándar = 1
    End Enum

    Public Property Id() As Int32
        Get
            Return m_Id
        End Get
        Set(ByVal value As Int32)
            m_Id = value
        End Set
    End Property

    Public Property TipoFecha() As String
        Get
            Return m_TipoFecha
        End Get
        Set(ByVal value As String)
            m_TipoFecha = value
        End Set
    End Property

    Public Property ImportXmlPath() As String
        Get
            Return m_ImportXmlPath
        End Get
        Set(ByVal value As String)
            m_ImportXmlPath = value
        End Set
    End Property

    Public Property ImportProcesedPath() As String
        Get
            Return m_ProcesedPath
        End Get
        Set(ByVal value As String)
            m_ProcesedPath = value
        End Set
    End Property

    Public Property ImportErrorPath() As String
        Get
            Return m_ImportErrorPath
        End Get
        Set(ByVal value As String)
            m_ImportErrorPath = value
        End Set
    End Property

    Public Property CtaIvaXPagar As String

    Public Property CtaIvaXCobrar As String

    ''' <summary>
    ''' This public m_ property is the storage behind MostrarImpuestosSum, so writing either one
    ''' changes what the other returns; the same pairing holds for m_MostrarImpuestosDet,
    ''' m_MostrarImpuestos, m_ImportarEspirit and m_IDProyEspirit.
    ''' </summary>
    Public Property m_MostrarImpuestosSum As Boolean
    Public Property MostrarImpuestosSum() As Boolean
        Get
            Return m_MostrarImpuestosSum
        End Get
        Set(ByVal value As Boolean)
            m_MostrarImpuestosSum = value
        End Set
    End Property

    Public Property m_MostrarImpuestosDet As Boolean
    Public Property MostrarImpuestosDet() As Boolean
        Get
            Return m_MostrarImpuestosDet
        End Get
        Set(ByVal value As Boolean)
            m_MostrarImpuestosDet = value
        End Set
    End Property

    Public Property m_MostrarImpuestos As Boolean
    Public Property MostrarImpuestos() As Boolean
        Get
            Return m_MostrarImpuestos
        End Get
        Set(ByVal value As Boolean)
            m_MostrarImpuestos = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer, so it accepts values outside OriginImportSource; callers must
    ''' cast to the enum or compare against its numeric values 0 and 1.
    ''' </summary>
    Public Property ImportSource As Integer

    Public Property AutoImportClient As Boolean

    Public Property AutoImportSupplier As Boolean

    Public Property AutoImportTrabajador As Boolean

    Public Property AutoImportProducts As Boolean

    Public Property AutoImportSupplierProducts As Boolean

    Public Property AutoImportTrabajadorProducts As Boolean

    Public Property m_ImportarEspirit As Boolean
    Public Property ImportarEspirit() As Boolean
        Get
            Return m_ImportarEspirit
        End Get
        Set(ByVal value As Boolean)
            m_ImportarEspirit = value
        End Set
    End Property

    Public Property m_IDProyEspirit As String
    Public Property IDProyEspirit() As String
        Get
            Return m_IDProyEspirit
        End Get
        Set(ByVal value As String)
            m_IDProyEspirit = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the public m_ properties above, this backing field is Private, so ExportNameFormat is
    ''' its only access point.
    ''' </summary>
    Private m_ExportNameFormat As String
    Public Property ExportNameFormat() As String
        Get
            Return m_ExportNameFormat
        End Get
        Set(ByVal value As String)
            m_ExportNameFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Stays False when the loader does not set it, since the constructor assigns nothing.
    ''' </summary>
    Public Property ValidarEstatusSAT As Boolean

End Class

End Namespace
