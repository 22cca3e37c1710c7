' Carries one record made of a name, a description, a field/value pair and a grouping number, plus
' the column names that map it to storage. No constructor is declared, so String properties read
' Nothing and Integer properties read 0 until set. Every property only stores and returns its
' value, with no checks.
Namespace Entity

    Public Class CLS_Export2ZalrevikRulersInfo

        Private m_Id As Integer
        Private m_Nombre As String
        Private m_Descripcion As String
        Private m_Campo As String
        Private m_Valor As String
        Private m_AgrupacionID As Integer


        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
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

        Public Property Campo() As String
            Get
                Return m_Campo
            End Get
            Set(ByVal Value As String)
                m_Campo = Value
            End Set
        End Property

        Public Property Valor() As String
            Get
                Return m_Valor
            End Get
            Set(ByVal Value As String)
                m_Valor = Value
            End Set
        End Property

        Public Property AgrupacionID() As Integer
            Get
                Return m_AgrupacionID
            End Get
            Set(ByVal Value As Integer)
                m_AgrupacionID = Value
            End Set
        End Property


        ''' <summary>
        ''' Column names as constants. Id maps to "NUM_DOC" rather than "Id", while every other
        ''' constant equals its property name, so renaming a property leaves the column it maps to
        ''' unchanged.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Campo As String = "Campo"
            Public Const Valor As String = "Valor"
            Public Const AgrupacionID = "AgrupacionID"
        End Class

    End Class

End Namespace
