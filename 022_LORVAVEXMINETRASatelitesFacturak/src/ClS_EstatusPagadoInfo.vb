''' <summary>
''' Holds one status record with an Id, a Nombre and a Descripcion, each a read/write property over
''' a private field with no checks. A nested class gives the matching column names. The empty
''' constructor leaves Id at 0 and both strings at Nothing.
''' </summary>
Public Class ClS_EstatusPagadoInfo

#Region "Constructores"
    ''' <summary>
    ''' Instancia un objeto clase y le asigna los valores default a cada una de las propiedades 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'Inicializamos
    End Sub

#End Region

#Region "Db Field Names"
    ''' <summary>
    ''' Property Id corresponds to the column Num_Doc; the other two column names match their
    ''' property names.
    ''' </summary>
    Public Class DataBaseFieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
    End Class
#End Region

#Region "Propiedades Instancia"
    ''' <summary>
    ''' Backing fields, read and written only through the properties below.
    ''' </summary>
    Private m_Id As Integer
    Private m_Nombre As String
    Private m_Descripcion As String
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

    Public Property Nombre As String
        Get
            Return m_Nombre
        End Get
        Set(ByVal value As String)
            m_Nombre = value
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

#End Region


End Class
