''' <summary>
''' Carries one record as plain get/set properties over private fields, with a nested class naming
''' the database column each property pairs with and an enumeration of two search kinds. Nothing is
''' validated or computed; a caller fills the object and reads the values back.
''' </summary>
Public Class CLS_Configurar_Formulario_Info

#Region "DataBase Field Name Constants"

    Public Class DataBaseFieldNames

        ''' <summary>
        ''' The Id property pairs with the column "Num_Doc", not a column called Id, so row-mapping
        ''' code has to use this constant rather than the property name.
        ''' </summary>
        Public Const Id As String = "Num_Doc"

        Public Const Componente As String = "Componente"

        Public Const Descripcion As String = "Descripcion"

        Public Const Estatus As String = "Estatus"

        Public Const Formulario As String = "Formulario"

        Public Const Tipo As String = "Tipo"

    End Class

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' The values 0 and 1 are set explicitly, so code that stores or compares them as integers
    ''' keeps working if the members are reordered.
    ''' </summary>
    Public Enum TiposBusqueda As Integer
        SearchMothXYear = 0
        SearchUserXDate = 1
    End Enum

#End Region

#Region "Properties"

    Private m_Id As Integer

    Private m_Componente As String

    Private m_Descripcion As String

    Private m_Estatus As Boolean

    Private m_Formulario As String

    Private m_Tipo As String


#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves every field at its type default: Id is 0, Estatus is False and each string is Nothing
    ''' until set.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property


    Public Property Componente() As String
        Get
            Return m_Componente
        End Get
        Set(ByVal value As String)
            m_Componente = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal value As String)
            m_Descripcion = value
        End Set
    End Property

    Public Property Estatus() As Boolean
        Get
            Return m_Estatus
        End Get
        Set(ByVal value As Boolean)
            m_Estatus = value
        End Set
    End Property

    Public Property Formulario() As String
        Get
            Return m_Formulario
        End Get
        Set(ByVal value As String)
            m_Formulario = value
        End Set
    End Property

    Public Property Tipo() As String
        Get
            Return m_Tipo
        End Get
        Set(ByVal value As String)
            m_Tipo = value
        End Set
    End Property

#End Region

End Class
