' Describes one comprobante type as a mutable object: description, CFD type, operation type,
' direction, retention flag and the report that renders it. It also holds a status enum and string
' constants naming the keys for those values. FindBy matches two instances by Descripcion alone.
Imports LORVAVEX.MINETRA.Satelites.CFD

Public Class CLS_TipoComprobanteInfo
    Private m_ID As Integer = 0
    ''' <summary>
    ''' Nothing leaves the field at TipoOperacion's default value until it is set.
    ''' </summary>
    Private m_TipoOperacion As TipoOperacion = Nothing
    Private m_descripcion As String = ""
    ''' <summary>
    ''' New instances default to TypeCFD.Ingreso.
    ''' </summary>
    Private m_TipoCfd As TypeCFD = TypeCFD.Ingreso
    Private m_ReportName As String = ""
    Private m_report As String = ""
    ''' <summary>
    ''' This is the only string field with a non-empty default, so ReportType reads "Rptx" until it
    ''' is changed.
    ''' </summary>
    Private m_ReportType As String = "Rptx"
    Private m_isRetencion As Boolean
    ''' <summary>
    ''' There is no initialiser, so CFDDirection reads as eCFDDirection value 0 until set.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection

    ''' <summary>
    ''' Members start at 1, so an unset TypeStatus variable, which holds 0, matches neither member.
    ''' </summary>
    Enum TypeStatus
        Pendiente = 1
        Terminado = 2
    End Enum
    ''' <summary>
    ''' Several keys differ from the property names they sit beside, for example Id is "NUM_DOC",
    ''' Descripcion is "TypeDescription" and IsRetencion is "EsRetencion". Lookups must use these
    ''' constants rather than the property names.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const TypeDescription As String = "TypeDescription"
        Public Const CFDType As String = "CFDType"
        Public Const CFDDirection As String = "CFDDirection"
        Public Const ReportName As String = "ReportName"
        Public Const Report As String = "Report"
        Public Const ReportType As String = "ReportType"
        Public Const Isretencion As String = "EsRetencion"
        Public Const TipoOperacion As String = "TipoOperacion"
    End Class

    Public Property Id As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    Public Property TipoOperacion As TipoOperacion
        Get
            Return m_TipoOperacion
        End Get
        Set(ByVal Value As TipoOperacion)
            m_TipoOperacion = Value
        End Set
    End Property

    Public Property Descripcion As String
        Get
            Return m_descripcion
        End Get
        Set(ByVal Value As String)
            m_descripcion = Value
        End Set
    End Property

    Public Property TipoCfd As TypeCFD
        Get
            Return m_TipoCfd
        End Get
        Set(ByVal Value As TypeCFD)
            m_TipoCfd = Value
        End Set
    End Property
    Public Property ReportName As String
        Get
            Return m_ReportName
        End Get
        Set(ByVal Value As String)
            m_ReportName = Value
        End Set
    End Property
    Public Property Report As String
        Get
            Return m_report
        End Get
        Set(ByVal Value As String)
            m_report = Value
        End Set
    End Property
    Public Property ReportType As String
        Get
            Return m_ReportType
        End Get
        Set(ByVal Value As String)
            m_ReportType = Value
        End Set
    End Property

    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal Value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = Value
        End Set
    End Property

    Public Property IsRetencion As Boolean
        Get
            Return m_isRetencion
        End Get
        Set(ByVal value As Boolean)
            m_isRetencion = value
        End Set
    End Property

    ''' <summary>
    ''' Tests equality by Descripcion only, using VB's = on strings. Nothing and empty text
    ''' therefore compare equal, and the Option Compare setting decides case sensitivity. Id,
    ''' TipoCfd and the other fields are ignored. Passing Nothing raises NullReferenceException when
    ''' its Descripcion is read.
    ''' </summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Boolean
        Return TipoInfo.Descripcion = Descripcion
    End Function
End Class
