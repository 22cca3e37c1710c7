' Holds one pairing of a user with a Sucursal value, plus an integer Id. The nested FieldName
' class gives the text name for each property.
Namespace EntityObjects
Public Class CLS_UserSucursalInfo

    Private m_ID As Integer
    ''' <summary>
    ''' Both strings start as empty text, so they read as "" and not Nothing until a caller assigns
    ''' them.
    ''' </summary>
    Private m_Usuario As String = ""
    Private m_Sucursal As String = ""
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property Usuario() As String
        Get
            Return m_Usuario
        End Get
        Set(ByVal value As String)
            m_Usuario = value
        End Set
    End Property
    Public Property Sucursal() As String
        Get
            Return m_Sucursal
        End Get
        Set(ByVal value As String)
            m_Sucursal = value
        End Set
    End Property
    Public Class FieldName

        ''' <summary>
        ''' Id and Usuario use num_doc and AsignadoAUsuario, the same names as in CLS_UserSerieInfo.
        ''' Only Sucursal matches its own property.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Usuario As String = "AsignadoAUsuario"
        Public Const Sucursal As String = "Sucursal"

    End Class

End Class
End Namespace
