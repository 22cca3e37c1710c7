' Holds one list entry identified by RFC and name, together with a list type, along with the key
' names used to read it and the allowed list types. The properties only wrap their fields, so
' setting a field and setting its property have the same effect.
Namespace EntityObjects
    Public Class CLS_ListanegraInfo

#Region "Properties"
        Private _ID As Integer
        Public Property Id() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        Private _RFC As String
        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal value As String)
                _RFC = value
            End Set
        End Property

        ''' <summary>
        ''' Public, unlike _ID and _RFC, so callers may read or write it without going through
        ''' Nombre.
        ''' </summary>
        Public _Nombre As String
        Public Property Nombre() As String
            Get
                Return _Nombre
            End Get
            Set(ByVal value As String)
                _Nombre = value
            End Set
        End Property

        ''' <summary>
        ''' Tipo is a String while TipoLista is numeric, so a caller matching an entry must convert,
        ''' for example "2" to NoLocalizados.
        ''' </summary>
        Public _Tipo As String
        Public Property Tipo() As String
            Get
                Return _Tipo
            End Get
            Set(ByVal value As String)
                _Tipo = value
            End Set
        End Property

#End Region

#Region "Fields"
        Public Class FieldName
            ''' <summary>
            ''' Maps to "NUM_DOC", the same key CLS_FacturasCancelacion_Info uses for its Id.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const RFC As String = "RFC"
            Public Const Nombre As String = "Nombre"
            Public Const Tipo As String = "Tipo"
        End Class
#End Region

#Region "Enums"
        ''' <summary>
        ''' Numbered from 1, so a TipoLista holding its default value of 0 names no member.
        ''' </summary>
        Public Enum TipoLista
            Incumplidos = 1
            NoLocalizados = 2
            Presuntos = 3
            Definitivos = 4
            Desvirtuaron = 5
        End Enum
#End Region

    End Class
End Namespace 'LORVAVEX.MINETRA.Satelites.Facturak
