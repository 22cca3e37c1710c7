' Describes an import mapping. CLS_FieldsImport_Info names a product together with a source book,
' a destination book and an internal destination book, and carries a list of
' CLS_FieldsImportDetail_Info rows. Each of those rows pairs a source field with a destination
' field, plus a field type and a parameter string. Both classes only hold values, and each has a
' nested FieldNames class giving the column names its properties are stored under.
Namespace EntityObjects

    ''' <summary>
    ''' One field-to-field pairing inside an import mapping. The TipoCampo and Parametro values are
    ''' kept as free text and are not checked here.
    ''' </summary>
    Public Class CLS_FieldsImportDetail_Info

        Private _CampoOrigen As String
        Private _CampoDestino As String
        Private _TipoCampo As String
        Private _Parametro As String

        Public Property CampoOrigen() As String
            Get
                Return _CampoOrigen
            End Get
            Set(ByVal Value As String)
                _CampoOrigen = Value
            End Set
        End Property

        Public Property CampoDestino() As String
            Get
                Return _CampoDestino
            End Get
            Set(ByVal Value As String)
                _CampoDestino = Value
            End Set
        End Property

        Public Property TipoCampo() As String
            Get
                Return _TipoCampo
            End Get
            Set(ByVal Value As String)
                _TipoCampo = Value
            End Set
        End Property

        Public Property Parametro() As String
            Get
                Return _Parametro
            End Get
            Set(ByVal Value As String)
                _Parametro = Value
            End Set
        End Property

        Class FieldNames

            ''' <summary>
            ''' Each detail column name is the same as its property name.
            ''' </summary>
            Public Const CampoOrigen As String = "CampoOrigen"
            Public Const CampoDestino As String = "CampoDestino"
            Public Const TipoCampo As String = "TipoCampo"
            Public Const Parametro As String = "Parametro"

        End Class


    End Class

    Public Class CLS_FieldsImport_Info


#Region "Private members"

        Private _ID As Integer
        Private _Producto As String
        Private _BookOrigen As String
        Private _BookDestino As String
        Private _BookDestinoInterno As String
        ''' <summary>
        ''' The class never creates this list, so Detalle stays Nothing until a caller assigns one.
        ''' Code that loops over it must check for Nothing or set a list first.
        ''' </summary>
        Private _Detalle As List(Of CLS_FieldsImportDetail_Info)

#End Region

#Region "Public properties"

        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal Value As Integer)
                _ID = Value
            End Set
        End Property

        Public Property Producto() As String
            Get
                Return _Producto
            End Get
            Set(ByVal Value As String)
                _Producto = Value
            End Set
        End Property

        Public Property BookOrigen() As String
            Get
                Return _BookOrigen
            End Get
            Set(ByVal Value As String)
                _BookOrigen = Value
            End Set
        End Property

        Public Property BookDestino() As String
            Get
                Return _BookDestino
            End Get
            Set(ByVal Value As String)
                _BookDestino = Value
            End Set
        End Property

        Public Property BookDestinoInterno() As String
            Get
                Return _BookDestinoInterno
            End Get
            Set(ByVal Value As String)
                _BookDestinoInterno = Value
            End Set
        End Property

        ''' <summary>
        ''' Hands back and stores the list reference itself, so items added through the returned
        ''' list show up on this object as well.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_FieldsImportDetail_Info)
            Get
                Return _Detalle
            End Get
            Set(ByVal Value As List(Of CLS_FieldsImportDetail_Info))
                _Detalle = Value
            End Set
        End Property


#End Region

        Class FieldNames

            ''' <summary>
            ''' The ID property is stored under NUM_DOC, while every other constant repeats its
            ''' property name. The detail class has no ID column at all.
            ''' </summary>
            Public Const ID As String = "NUM_DOC"
            Public Const Producto As String = "Producto"
            Public Const BookOrigen As String = "BookOrigen"
            Public Const BookDestino As String = "BookDestino"
            Public Const BookDestinoInterno As String = "BookDestinoInterno"

        End Class

    End Class

End Namespace
