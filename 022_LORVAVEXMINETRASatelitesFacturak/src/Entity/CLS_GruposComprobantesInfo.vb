' Holds one grouped-comprobante row as plain mutable values and pairs it with the column names
' used to read or write that row. Each property only reads or writes its private field, with no
' validation, so callers must set every value they need before use. The two nested classes expose
' the same set of names, once as constants and once as overridable instance properties.
Imports System
Imports System.ComponentModel

Namespace Entity

Public Class CLS_GruposComprobantesInfo


    ''' <summary>
    ''' Backing field for Id; it is stored under the column name NUM_DOC, not Id.
    ''' </summary>
    Private m_Id As Integer
    Private m_GruposNombreId As Integer
    Private m_UUID As String
    Private m_gMaestraId As Integer
    ''' <summary>
    ''' Mes is held as free text, so nothing limits it to twelve months; Año is a number and
    ''' defaults to 0 when never set.
    ''' </summary>
    Private m_Mes As String
    Private m_Año As Integer
    Private m_RFC As String
    ''' <summary>
    ''' Monto is a Double, so amounts carry binary floating-point rounding; for example 0.1 + 0.2
    ''' does not equal exactly 0.3.
    ''' </summary>
    Private m_Monto As Double

    Public Property Id() As Integer
      Get
        Return Me.m_Id
      End Get
      Set(ByVal value As Integer)
        Me.m_Id = value
      End Set
    End Property
    Public Property GruposNombreId() As Integer
      Get
        Return Me.m_GruposNombreId
      End Get
      Set(ByVal value As Integer)
        Me.m_GruposNombreId = value
      End Set
    End Property
    Public Property UUID() As String
      Get
        Return Me.m_UUID
      End Get
      Set(ByVal value As String)
        Me.m_UUID = value
      End Set
    End Property
    Public Property gMaestraId() As Integer
      Get
        Return Me.m_gMaestraId
      End Get
      Set(ByVal value As Integer)
        Me.m_gMaestraId = value
      End Set
    End Property
    Public Property Mes() As String
      Get
        Return Me.m_Mes
      End Get
      Set(ByVal value As String)
        Me.m_Mes = value
      End Set
    End Property
    Public Property Año() As Integer
      Get
        Return Me.m_Año
      End Get
      Set(ByVal value As Integer)
        Me.m_Año = value
      End Set
    End Property
    Public Property RFC() As String
      Get
        Return Me.m_RFC
      End Get
      Set(ByVal value As String)
        Me.m_RFC = value
      End Set
    End Property
    Public Property Monto() As Double
      Get
        Return Me.m_Monto
      End Get
      Set(ByVal value As Double)
        Me.m_Monto = value
      End Set
    End Property

    ''' <summary>
    ''' Compile-time constants; Id maps to NUM_DOC, so any code matching rows by these names must
    ''' use NUM_DOC for the key.
    ''' </summary>
    Public Class DataBaseFieldName
      Public Const Id As String = "NUM_DOC"
      Public Const UUID As String = "UUID"
      Public Const gMaestraId As String = "gMaestraId"
      Public Const GruposNombreId As String = "GruposNombreId"
      Public Const Año As String = "Año"
      Public Const Mes As String = "Mes"
      Public Const RFC As String = "RFC"
      Public Const Monto As String = "Monto"
    End Class
    ''' <summary>
    ''' Gives the same names as DataBaseFieldName but is read through an instance; because the
    ''' properties are Overridable, a derived class can return different column names without
    ''' changing its callers.
    ''' </summary>
    Public Class FieldNames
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

End Class
End Namespace
