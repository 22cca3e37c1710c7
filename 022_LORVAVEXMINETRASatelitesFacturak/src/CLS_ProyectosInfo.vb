''' <summary>
''' Holds a project's id, key and description as plain pass-through properties, with FieldNames
''' giving the matching column names.
''' </summary>
Public Class CLS_ProyectosInfo
    Private m_Id As Integer
    ''' <summary>
    ''' Neither m_Clave nor m_Descripcion has an initializer, so Clave and Descripcion return
    ''' Nothing until they are set.
    ''' </summary>
    Private m_Clave As String
    Private m_Descripcion As String

    Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal Value As Integer)
            Me.m_Id = Value
        End Set
    End Property
    Property Clave() As String
        Get
            Return Me.m_Clave
        End Get
        Set(ByVal Value As String)
            Me.m_Clave = Value
        End Set
    End Property
    Property Descripcion() As String
        Get
            Return Me.m_Descripcion
        End Get
        Set(ByVal Value As String)
            Me.m_Descripcion = Value
        End Set
    End Property


#Region "Nombre de los campos en la tabla de la base de datos"
    Public Class FieldNames
        ''' <summary>
        ''' The Id property maps to the column "num_doc".
        ''' </summary>
        Public Const Id = "num_doc"
        Public Const Clave = "Clave"
        Public Const Descripcion = "Descripcion"

    End Class
#End Region

End Class
