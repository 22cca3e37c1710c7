' Holds one catalog entry: an integer Id plus Clave and Descripcion strings. Each property reads
' and writes its private backing field directly, with no validation, so null or empty strings are
' kept as given and Id starts at 0.
Namespace EntityObjects
    Public Class CLS_CFDIExportacionInfo
        Private m_Id As Integer
        Private m_Clave As String
        Private m_Descripcion As String

        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property Clave As String
            Get
                Return m_Clave
            End Get
            Set(value As String)
                m_Clave = value
            End Set
        End Property

        Public Property Descripcion As String
            Get
                Return m_Descripcion
            End Get
            Set(value As String)
                m_Descripcion = value
            End Set
        End Property

        ''' <summary>
        ''' Name strings paired with the properties. Clave and Descripcion use their own names, but
        ''' Id pairs with "NUM_DOC", so code that looks up the Id value by name needs that constant.
        ''' </summary>
        Public Class Fieldname
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class
    End Class

End Namespace
