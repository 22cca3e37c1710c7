' Holds fiscal legends as plain objects: a CLS_LeyendasFiscalesInfo with an id, a version and a
' list of CLS_LeyendaInfo entries. Each entry is a disposition, a norm and a text. Properties are
' bare getters and setters with no checks, and each class has a nested FieldNames class of key
' names.
Namespace EntityObjects.Complementos

    Public Class CLS_LeyendasFiscalesInfo

        Private _ID As Integer
        Private _Version As String
        Private _Leyenda As List(Of CLS_LeyendaInfo)

        Public Property Id As Integer
            Set(ByVal value As Integer)
                _ID = value
            End Set
            Get
                Return _ID
            End Get
        End Property

        Public Property Version As String
            Set(ByVal value As String)
                _Version = value
            End Set
            Get
                Return _Version
            End Get
        End Property

        ''' <summary>
        ''' The property is named Leyendas while its backing field is _Leyenda. The getter returns
        ''' the same list rather than a copy, so added entries remain in the object.
        ''' </summary>
        Public Property Leyendas As List(Of CLS_LeyendaInfo)
            Set(ByVal value As List(Of CLS_LeyendaInfo))
                _Leyenda = value
            End Set
            Get
                Return _Leyenda
            End Get
        End Property

        ''' <summary>
        ''' Defaults to id 0, version "1.0" and an empty list, so entries can be added immediately.
        ''' </summary>
        Public Sub New()

            _ID = 0
            _Version = "1.0"
            _Leyenda = New List(Of CLS_LeyendaInfo)()
        End Sub

        Public Class FieldNames

            ''' <summary>
            ''' The ID constant maps to the key NUM_DOC rather than its own name.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"

        End Class

    End Class

    Public Class CLS_LeyendaInfo

        Private _DisposicionFiscal As String
        Private _Norma As String
        Private _TextoLeyenda As String

        Public Property DisposicionFiscal As String
            Set(ByVal value As String)
                _DisposicionFiscal = value
            End Set
            Get
                Return _DisposicionFiscal
            End Get
        End Property

        Public Property Norma As String
            Set(ByVal value As String)
                _Norma = value
            End Set
            Get
                Return _Norma
            End Get
        End Property

        Public Property TextoLeyenda As String
            Set(ByVal value As String)
                _TextoLeyenda = value
            End Set
            Get
                Return _TextoLeyenda
            End Get
        End Property

        ''' <summary>
        ''' The constructor sets nothing, so all three strings start as Nothing rather than empty,
        ''' unlike the strings of the parent class.
        ''' </summary>
        Public Sub New()


        End Sub

        Public Class FieldNames

            Public Const DisposicionFiscal As String = "DisposicionFiscal"
            Public Const Norma As String = "Norma"
            Public Const TextoLeyenda As String = "TextoLeyenda"

        End Class

    End Class

End Namespace
