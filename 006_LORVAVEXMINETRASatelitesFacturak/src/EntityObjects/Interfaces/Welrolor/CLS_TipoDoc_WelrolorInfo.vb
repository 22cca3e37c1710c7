' Holds one document-type entry made of an integer Id, a Clave and a TipoDocumento text, kept in
' plain read/write properties with no checks. FieldNames gives the column name for each property.
Namespace EntityObjects.Interfaces.Welrolor
    Public Class CLS_TipoDoc_WelrolorInfo

#Region "Attributes"

        Private _Id As Integer
        Private _Clave As String
        Private _TipoDocumento As String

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

        Public Property Clave() As String
            Get
                Return _Clave
            End Get
            Set(ByVal Value As String)
                _Clave = Value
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


#End Region

#Region "FieldsNames"

        Class FieldNames

            ''' <summary>
            ''' Id is stored under the mixed-case Num_Doc, and the other two constants repeat their
            ''' property names.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const Clave As String = "Clave"
            Public Const TipoDocumento As String = "TipoDocumento"

        End Class

#End Region

    End Class
End Namespace
