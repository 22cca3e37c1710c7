' Holds one related-document record: an Id, a TipoRelacion, a UUID and two operation integers,
' each a plain get/set property with no checks. The nested Fieldname class gives each property a
' text name, so callers can match properties to named fields without spelling the names out.
Namespace EntityObjects
Public Class CLS_CfdiRetenidosRelacionadosInfo
    ''' <summary>
    ''' The constructor assigns nothing, so integer fields start at 0 and string fields start as
    ''' Nothing.
    ''' </summary>
    Private m_Id As Integer
    Private m_TipoRelacion As String
    Private m_UUID As String
    Private m_OperacionId As Integer
    Private m_OperacionBookId As Integer
    Public Sub New()

    End Sub
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property
    Public Property TipoRelacion() As String
        Get
            Return m_TipoRelacion
        End Get
        Set(ByVal value As String)
            m_TipoRelacion = value
        End Set
    End Property
    Public Property UUID() As String
        Get
            Return m_UUID
        End Get
        Set(ByVal value As String)
            m_UUID = value
        End Set
    End Property
    Public Property OperacionId() As Integer
        Get
            Return m_OperacionId
        End Get
        Set(ByVal value As Integer)
            m_OperacionId = value
        End Set
    End Property
    Public Property OperacionBookId() As Integer
        Get
            Return m_OperacionBookId
        End Get
        Set(ByVal value As Integer)
            m_OperacionBookId = value
        End Set
    End Property
    ''' <summary>
    ''' Id pairs with NUM_DOC rather than with its own name. The other four names match their
    ''' properties exactly.
    ''' </summary>
    Public Class Fieldname
        Public Const Id As String = "NUM_DOC"
        Public Const TipoRelacion As String = "TipoRelacion"
        Public Const UUID As String = "UUID"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
    End Class
End Class
End Namespace
