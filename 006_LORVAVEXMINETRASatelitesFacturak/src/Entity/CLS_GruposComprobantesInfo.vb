' Holds one record as plain mutable properties, plus two parallel sets of column names for mapping
' it to and from storage. Each property only stores and returns its backing field, so nothing here
' validates, defaults or converts values. DataBaseFieldName gives the names as constants usable
' without an instance, while FieldNames returns the same strings through overridable instance
' properties.
Namespace Entity
Public Class CLS_GruposComprobantesInfo

#Region " Attributes "

    ''' <summary>
    ''' Until set, the Int32 fields hold 0, the strings hold Nothing and Monto holds 0.0, so reading
    ''' an unfilled instance returns those values rather than failing.
    ''' </summary>
    Private m_Id As Int32
    Private m_GruposNombreId As Int32
    Private m_UUID As String
    Private m_gMaestraId As Int32
    Private m_Mes As String
    ''' <summary>
    ''' Mes is kept as text while Año is an integer, so ordering or comparing by the two together
    ''' needs Mes converted first.
    ''' </summary>
    Private m_Año As Int32
    Private m_RFC As String
    ''' <summary>
    ''' Monto is a Double, so it holds binary floating-point values; the setter stores whatever it
    ''' is given.
    ''' </summary>
    Private m_Monto As Double

#End Region

#Region "Properties"
    Public Property Id() As Int32
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Int32)
            m_Id = Value
        End Set
    End Property


    Public Property GruposNombreId() As Int32
        Get
            Return m_GruposNombreId
        End Get
        Set(ByVal Value As Int32)
            m_GruposNombreId = Value
        End Set
    End Property


    Public Property UUID() As String
        Get
            Return m_UUID
        End Get
        Set(ByVal Value As String)
            m_UUID = Value
        End Set
    End Property


    Public Property gMaestraId() As Int32
        Get
            Return m_gMaestraId
        End Get
        Set(ByVal Value As Int32)
            m_gMaestraId = Value
        End Set
    End Property


    Public Property Mes() As String
        Get
            Return m_Mes
        End Get
        Set(ByVal Value As String)
            m_Mes = Value
        End Set
    End Property


    Public Property Año() As Int32
        Get
            Return m_Año
        End Get
        Set(ByVal Value As Int32)
            m_Año = Value
        End Set
    End Property


    Public Property RFC() As String
        Get
            Return m_RFC
        End Get
        Set(ByVal Value As String)
            m_RFC = Value
        End Set
    End Property


    Public Property Monto() As Double
        Get
            Return m_Monto
        End Get
        Set(ByVal Value As Double)
            m_Monto = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Id maps to NUM_DOC rather than Id, so code reading the key column must use this constant,
    ''' not the property name.
    ''' </summary>
    Class DataBaseFieldName
        Public Const Id As String = "NUM_DOC"
        Public Const UUID As String = "UUID"
        Public Const gMaestraId As String = "gMaestraId"
        Public Const GruposNombreId As String = "GruposNombreId"
        Public Const Año As String = "Año"
        Public Const Mes As String = "Mes"
        Public Const RFC As String = "RFC"
        Public Const Monto As String = "Monto"
    End Class

#Region "Class FieldNames"
    ''' <summary>
    ''' Holds the same literals as DataBaseFieldName, but as Overridable instance properties, so it
    ''' needs an instance and lets a subclass return other names; a renamed column must be changed
    ''' here and in DataBaseFieldName together.
    ''' </summary>
    Class FieldNames

        Public Overridable ReadOnly Property Id() As String
            Get
                Return "NUM_DOC"
            End Get
        End Property
        Public Overridable ReadOnly Property GruposNombreId() As String
            Get
                Return "GruposNombreId"
            End Get
        End Property
        Public Overridable ReadOnly Property UUID() As String
            Get
                Return "UUID"
            End Get
        End Property
        Public Overridable ReadOnly Property gMaestraId() As String
            Get
                Return "gMaestraId"
            End Get
        End Property
        Public Overridable ReadOnly Property Mes() As String
            Get
                Return "Mes"
            End Get
        End Property
        Public Overridable ReadOnly Property Año() As String
            Get
                Return "Año"
            End Get
        End Property
        Public Overridable ReadOnly Property RFC() As String
            Get
                Return "RFC"
            End Get
        End Property
        Public Overridable ReadOnly Property Monto() As String
            Get
                Return "Monto"
            End Get
        End Property

    End Class
#End Region
End Class
End Namespace
