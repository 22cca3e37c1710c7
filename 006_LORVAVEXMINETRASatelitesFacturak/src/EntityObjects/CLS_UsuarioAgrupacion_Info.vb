' Holds one row linking a user to a group: a row Id, the user's id as text, the group's integer id
' and the group's name. The properties store values as given, and FieldName maps each one to its
' column name.
Namespace EntityObjects
    Public Class CLS_UsuarioAgrupacion_Info
        Private _Id As Integer
        ''' <summary>
        ''' The user id is a String while the group id is an Integer, so the two keys are compared
        ''' and stored differently.
        ''' </summary>
        Private _IdUsuario As String
        Private _IdAgrupacion As Integer
        Private _NombreAgrupacion As String

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property IdUsuario() As String
            Get
                Return _IdUsuario
            End Get
            Set(ByVal Value As String)
                _IdUsuario = Value
            End Set
        End Property

        Public Property IdAgrupacion() As Integer
            Get
                Return _IdAgrupacion
            End Get
            Set(ByVal Value As Integer)
                _IdAgrupacion = Value
            End Set
        End Property

        Public Property NombreAgrupacion() As String
            Get
                Return _NombreAgrupacion
            End Get
            Set(ByVal Value As String)
                _NombreAgrupacion = Value
            End Set
        End Property

        ''' <summary>
        ''' Id maps to the uppercase column "NUM_DOC"; the other constants repeat their property
        ''' names.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const IdUsuario As String = "IdUsuario"
            Public Const IdAgrupacion As String = "IdAgrupacion"
            Public Const NombreAgrupacion As String = "NombreAgrupacion"
        End Class
    End Class
End Namespace
