' Holds the general configuration as one record of read/write properties, each backed by a private
' field that stores the value as given. The nested DataBaseFieldName class gives the stored column
' or key name for each setting. Code that fills or saves a record has to use those constants,
' because several of them differ from the property names. Five settings (MostrarImpuestosSum,
' MostrarImpuestosDet, MostrarImpuestos, ImportarEspirit and IDProyEspirit) pass through a second
' public property with an m_ prefix, so both names share one backing field. Until they are set,
' Booleans read False, strings Nothing and Integers 0.
Imports System


Namespace Entity
    Public Class CLS_GeneralConfigInfo

        ''' <summary>
        ''' The members have no explicit values, so the language numbers them from zero: XML is 0
        ''' and TXT_Estándar is 1.
        ''' </summary>
        Public Enum OriginImportSource
            XML
            TXT_Estándar
        End Enum

        ''' <summary>
        ''' Backing field for Id; it reads 0 until assigned.
        ''' </summary>
        Dim m_Id As Integer
        ''' <summary>
        ''' Each constant is the stored name of a setting, so a renamed column is changed here and
        ''' not in the properties. Several constants do not match their property: ImportProcesedPath
        ''' maps to ProcesedPath, and each AutoImport setting maps to a name starting with import.
        ''' </summary>
        Public Class DataBaseFieldName
            ''' <summary>
            ''' Has no As clause, so its type comes from the string literal. The key column is
            ''' Num_Doc, not Id.
            ''' </summary>
            Public Const Id = "Num_Doc"
            Public Const ImportXmlPath As String = "ImportXmlPath"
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
            ''' These six names start with lower-case import and drop the Auto prefix that their
            ''' properties carry.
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
        ''' Record key, paired with the Num_Doc column rather than a column named Id.
        ''' </summary>
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as free text; no check limits it to particular values.
        ''' </summary>
        Dim m_TipoFecha As String
        Public Property TipoFecha As String
            Get
                Return m_TipoFecha
            End Get
            Set(value As String)
                m_TipoFecha = value
            End Set
        End Property

        Dim m_ImportXmlPath As String
        Public Property ImportXmlPath As String
            Get
                Return m_ImportXmlPath
            End Get
            Set(value As String)
                m_ImportXmlPath = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field named after the ProcesedPath column, not after the ImportProcesedPath
        ''' property.
        ''' </summary>
        Dim m_ProcesedPath As String
        Public Property ImportProcesedPath As String
            Get
                Return m_ProcesedPath
            End Get
            Set(value As String)
                m_ProcesedPath = value
            End Set
        End Property

        Dim m_ImportErrorPath As String
        Public Property ImportErrorPath As String
            Get
                Return m_ImportErrorPath
            End Get
            Set(value As String)
                m_ImportErrorPath = value
            End Set
        End Property

        Dim _CtaIvaXPagar As String
        Public Property CtaIvaXPagar As String
            Get
                Return _CtaIvaXPagar
            End Get
            Set(value As String)
                _CtaIvaXPagar = value
            End Set
        End Property

        Dim _CtaIvaXCobrar As String
        Public Property CtaIvaXCobrar As String
            Get
                Return _CtaIvaXCobrar
            End Get
            Set(value As String)
                _CtaIvaXCobrar = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the value for both m_MostrarImpuestosSum and MostrarImpuestosSum, so writing
        ''' through either name changes what the other returns.
        ''' </summary>
        Dim _m_MostrarImpuestosSum As Boolean
        Public Property m_MostrarImpuestosSum As Boolean
            Get
                Return _m_MostrarImpuestosSum
            End Get
            Set(value As Boolean)
                _m_MostrarImpuestosSum = value
            End Set
        End Property
        ''' <summary>
        ''' Passes straight through to m_MostrarImpuestosSum. For example, setting
        ''' MostrarImpuestosSum = True makes m_MostrarImpuestosSum read True as well.
        ''' </summary>
        Public Property MostrarImpuestosSum As Boolean
            Get
                Return m_MostrarImpuestosSum
            End Get
            Set(value As Boolean)
                m_MostrarImpuestosSum = value
            End Set
        End Property

        ''' <summary>
        ''' Shared store for m_MostrarImpuestosDet and MostrarImpuestosDet.
        ''' </summary>
        Dim _m_MostrarImpuestosDet As Boolean
        Public Property m_MostrarImpuestosDet As Boolean
            Get
                Return _m_MostrarImpuestosDet
            End Get
            Set(value As Boolean)
                _m_MostrarImpuestosDet = value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes through m_MostrarImpuestosDet and adds no logic of its own.
        ''' </summary>
        Public Property MostrarImpuestosDet As Boolean
            Get
                Return m_MostrarImpuestosDet
            End Get
            Set(value As Boolean)
                m_MostrarImpuestosDet = value
            End Set
        End Property

        ''' <summary>
        ''' Shared store for m_MostrarImpuestos and MostrarImpuestos.
        ''' </summary>
        Dim _m_MostrarImpuestos As Boolean
        Public Property m_MostrarImpuestos As Boolean
            Get
                Return _m_MostrarImpuestos
            End Get
            Set(value As Boolean)
                _m_MostrarImpuestos = value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to m_MostrarImpuestos, so both names always return the same value.
        ''' </summary>
        Public Property MostrarImpuestos As Boolean
            Get
                Return m_MostrarImpuestos
            End Get
            Set(value As Boolean)
                m_MostrarImpuestos = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Integer, not as OriginImportSource, and nothing in this class ties it to
        ''' the enum. A value of 0 means XML only when callers compare it with the enum, and
        ''' out-of-range numbers are kept as given.
        ''' </summary>
        Dim _ImportSource As Integer
        Public Property ImportSource As Integer
            Get
                Return _ImportSource
            End Get
            Set(value As Integer)
                _ImportSource = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False, so each auto-import flag stays off until a value is assigned.
        ''' </summary>
        Dim _AutoImportClient As Boolean
        Public Property AutoImportClient As Boolean
            Get
                Return _AutoImportClient
            End Get
            Set(value As Boolean)
                _AutoImportClient = value
            End Set
        End Property

        Dim _AutoImportSupplier As Boolean
        Public Property AutoImportSupplier As Boolean
            Get
                Return _AutoImportSupplier
            End Get
            Set(value As Boolean)
                _AutoImportSupplier = value
            End Set
        End Property

        Dim _AutoImportTrabajador As Boolean
        Public Property AutoImportTrabajador As Boolean
            Get
                Return _AutoImportTrabajador
            End Get
            Set(value As Boolean)
                _AutoImportTrabajador = value
            End Set
        End Property

        Dim _AutoImportProducts As Boolean
        Public Property AutoImportProducts As Boolean
            Get
                Return _AutoImportProducts
            End Get
            Set(value As Boolean)
                _AutoImportProducts = value
            End Set
        End Property


        Dim _AutoImportSupplierProducts As Boolean
        Public Property AutoImportSupplierProducts As Boolean
            Get
                Return _AutoImportSupplierProducts
            End Get
            Set(value As Boolean)
                _AutoImportSupplierProducts = value
            End Set
        End Property

        Dim _AutoImportTrabajadorProducts As Boolean
        Public Property AutoImportTrabajadorProducts As Boolean
            Get
                Return _AutoImportTrabajadorProducts
            End Get
            Set(value As Boolean)
                _AutoImportTrabajadorProducts = value
            End Set
        End Property

        ''' <summary>
        ''' Shared store for m_ImportarEspirit and ImportarEspirit.
        ''' </summary>
        Dim _m_ImportarEspirit As Boolean
        Public Property m_ImportarEspirit As Boolean
            Get
                Return _m_ImportarEspirit
            End Get
            Set(value As Boolean)
                _m_ImportarEspirit = value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to m_ImportarEspirit, so a write through either name is seen by both.
        ''' </summary>
        Public Property ImportarEspirit As Boolean
            Get
                Return m_ImportarEspirit
            End Get
            Set(value As Boolean)
                m_ImportarEspirit = value
            End Set
        End Property

        ''' <summary>
        ''' Shared store for m_IDProyEspirit and IDProyEspirit; it is Nothing until set.
        ''' </summary>
        Dim _m_IDProyEspirit As String
        Public Property m_IDProyEspirit As String
            Get
                Return _m_IDProyEspirit
            End Get
            Set(value As String)
                _m_IDProyEspirit = value
            End Set
        End Property
        ''' <summary>
        ''' Delegates to m_IDProyEspirit and keeps the string unchanged.
        ''' </summary>
        Public Property IDProyEspirit As String
            Get
                Return m_IDProyEspirit
            End Get
            Set(value As String)
                m_IDProyEspirit = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as plain text with no format checking.
        ''' </summary>
        Dim m_ExportNameFormat As String
        Public Property ExportNameFormat As String
            Get
                Return m_ExportNameFormat
            End Get
            Set(value As String)
                m_ExportNameFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False until a value is assigned.
        ''' </summary>
        Dim _ValidarEstatusSAT As Boolean
        Public Property ValidarEstatusSAT As Boolean
            Get
                Return _ValidarEstatusSAT
            End Get
            Set(value As Boolean)
                _ValidarEstatusSAT = value
            End Set
        End Property

    End Class
End Namespace
