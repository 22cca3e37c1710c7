' Holds one record of an Id, a TipoRelacion, a UUID and two operation identifiers as plain get/set
' properties over private fields, with no checks or derived values. The nested Fieldname class
' gives the name string each property is paired with, so code that maps records by name can read
' the names from there.
Namespace EntityObjects
    Public Class CLS_CfdiRetenidosRelacionadosInfo
        Private m_Id As Integer
        ''' <summary>
        ''' The string fields start as Nothing and the Integer fields start as 0 until they are set,
        ''' because the empty constructor assigns nothing.
        ''' </summary>
        Private m_TipoRelacion As String
        Private m_UUID As String
        Private m_OperacionId As Integer
        Private m_OperacionBookId As Integer

        Public Sub New()

        End Sub
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property
        Public Property TipoRelacion As String
            Get
                Return m_TipoRelacion
            End Get
            Set(value As String)
                m_TipoRelacion = value
            End Set
        End Property
        Public Property UUID As String
            Get
                Return m_UUID
            End Get
            Set(value As String)
                m_UUID = value
            End Set
        End Property
        Public Property OperacionId As Integer
            Get
                Return m_OperacionId
            End Get
            Set(value As Integer)
                m_OperacionId = value
            End Set
        End Property
        Public Property OperacionBookId As Integer
            Get
                Return m_OperacionBookId
            End Get
            Set(value As Integer)
                m_OperacionBookId = value
            End Set
        End Property

        Public Class Fieldname
            ''' <summary>
            ''' Id is paired with NUM_DOC rather than with its own property name, so a lookup by the
            ''' string "Id" would not match it.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const TipoRelacion As String = "TipoRelacion"
            Public Const UUID As String = "UUID"
            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"

        End Class
    End Class

End Namespace
