' Holds one row that links an RFC_Emisor with a TipoDocumento and a Serie, plus an integer Id. The
' values are stored through plain read/write properties with no validation. FieldNames gives the
' column name for each property.
Namespace EntityObjects.Interfaces.Welrolor
    Public Class CLS_Tab_CIAXTIPO_WelrolorInfo

#Region "Attributes"

        Private _Id As Integer
        Private _RFC_Emisor As String
        Private _TipoDocumento As String
        Private _Serie As String

#End Region

#Region "Properties"

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property RFC_Emisor() As String
            Get
                Return _RFC_Emisor
            End Get
            Set(ByVal Value As String)
                _RFC_Emisor = Value
            End Set
        End Property

        Public Property TipoDocumento() As String
            Get
                Return _TipoDocumento
            End Get
            Set(ByVal Value As String)
                _TipoDocumento = Value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return _Serie
            End Get
            Set(ByVal Value As String)
                _Serie = Value
            End Set
        End Property

#End Region

#Region "FieldsNames"

        Class FieldNames

            ''' <summary>
            ''' Id is stored under the mixed-case Num_Doc, and every other constant repeats its
            ''' property name.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const RFC_Emisor As String = "RFC_Emisor"
            Public Const TipoDocumento As String = "TipoDocumento"
            Public Const Serie As String = "Serie"

        End Class

#End Region

    End Class
End Namespace
