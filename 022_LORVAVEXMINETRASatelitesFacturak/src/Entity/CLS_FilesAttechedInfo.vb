' Holds the metadata of one attached file: its key, two integer reference ids, a name, a
' description and a storage path, with the matching column names. The empty constructor leaves
' String properties as Nothing and Integer properties as 0. Each property only stores and returns
' its value.
Namespace Entity

    Public Class CLS_FilesAttechedInfo

        Public Sub New()
        End Sub

        Private m_Id As Integer
        Private m_gMaestraId As Integer
        Private m_FileUploadedId As Integer
        Private m_Nombre As String
        Private m_Descripcion As String
        ''' <summary>
        ''' The path is kept as given. Nothing here checks that it exists, normalises separators or
        ''' makes it absolute.
        ''' </summary>
        Private m_Ruta_Archivo As String

        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        Public Property gMaestraId() As Integer
            Get
                Return m_gMaestraId
            End Get
            Set(ByVal Value As Integer)
                m_gMaestraId = Value
            End Set
        End Property

        Public Property FileUploadedId() As Integer
            Get
                Return m_FileUploadedId
            End Get
            Set(ByVal Value As Integer)
                m_FileUploadedId = Value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal Value As String)
                m_Nombre = Value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property

        Public Property Ruta_Archivo() As String
            Get
                Return m_Ruta_Archivo
            End Get
            Set(ByVal Value As String)
                m_Ruta_Archivo = Value
            End Set
        End Property

        ''' <summary>
        ''' Id maps to "Num_Doc", with different letter case from the "NUM_DOC" used by the tax and
        ''' related-document classes. Any code that matches column names case-sensitively must keep
        ''' each class's own spelling.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Ruta_Archivo As String = "Ruta_Archivo"
            Public Const gMaestraId As String = "gMaestraId"
            Public Const FileUploadedId As String = "FileUploadedId"
        End Class

    End Class

End Namespace
