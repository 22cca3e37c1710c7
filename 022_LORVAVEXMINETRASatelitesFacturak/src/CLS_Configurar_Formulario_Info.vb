''' <summary>
''' Holds one form-component record as six private fields, each behind a read/write property that
''' stores and returns the value with no checks. A nested class gives the database column name for
''' each property. The empty constructor leaves Id at 0, Estatus at False and the four strings at
''' Nothing. The class also declares a two-value search-type enum, which nothing in the class itself
''' reads.
''' </summary>
Public Class CLS_Configurar_Formulario_Info


#Region "Constructores"
    ''' <summary>
    ''' Instancia un objeto clase y le asigna los valores default a cada una de las propiedades 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'Inicializamos
    End Sub

#End Region

    ''' <summary>
    ''' Two search kinds; no member of this class takes or returns this enum.
    ''' </summary>
    Public Enum TiposBusqueda
        SearchMothXYear
        SearchUserXDate
    End Enum

#Region "Db Field Names"
    ''' <summary>
    ''' Column names as constants; property Id maps to column "Num_Doc", while the other five column
    ''' names match their property names.
    ''' </summary>
    Public Class DataBaseFieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Componente As String = "Componente"
        Public Const Descripcion As String = "Descripcion"
        Public Const Estatus As String = "Estatus"
        Public Const Formulario As String = "Formulario"
        Public Const Tipo As String = "Tipo"
    End Class
#End Region

#Region "Propiedades Instancia"
    ''' <summary>
    ''' Backing fields read and written only through the matching properties below.
    ''' </summary>
    Private m_Id As Integer
    Private m_Componente As String
    Private m_Descripcion As String
    ''' <summary>
    ''' Boolean status flag; it stays False until a caller sets it.
    ''' </summary>
    Private m_Estatus As Boolean
    Private m_Formulario As String
    Private m_Tipo As String
#End Region

#Region "Propiedades"

    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property Componente As String
        Get
            Return m_Componente
        End Get
        Set(ByVal value As String)
            m_Componente = value
        End Set
    End Property

    Public Property Descripcion As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal value As String)
            m_Descripcion = value
        End Set
    End Property

    Public Property Estatus As Boolean
        Get
            Return m_Estatus
        End Get
        Set(ByVal value As Boolean)
            m_Estatus = value
        End Set
    End Property

    Public Property Formulario As String
        Get
            Return m_Formulario
        End Get
        Set(ByVal value As String)
            m_Formulario = value
        End Set
    End Property


    Public Property Tipo As String
        Get
            Return m_Tipo
        End Get
        Set(ByVal value As String)
            m_Tipo = value
        End Set
    End Property

#End Region


End Class
