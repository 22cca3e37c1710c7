' Holds one tax entry with a tax code, a factor type, a rate or quota, an amount and an operation
' number, all as text except the two integers, plus its column names. The constructor sets every
' string to "" and both integers to 0, so no property returns Nothing unless a caller assigns it.
' Fields offers the column names as constants, and FieldNames offers the same text as overridable
' properties.
Imports System

Namespace Entity

    Public Class CLS_Traslado

        Private _ID As Integer
        Private _Impuesto As String
        Private _TipoFactor As String
        ''' <summary>
        ''' TasaOCuota and Importe are stored independently as given. Nothing here derives the
        ''' amount from the rate or checks that the two agree.
        ''' </summary>
        Private _TasaOCuota As String
        Private _Importe As String
        Private _OperacionId As Integer

        Public Sub New()
            _ID = 0
            _Impuesto = ""
            _TipoFactor = ""
            _TasaOCuota = ""
            _Importe = ""
            _OperacionId = 0
        End Sub

        Public Property Id() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal Value As Integer)
                _ID = Value
            End Set
        End Property
        Public Property Impuesto() As String
            Get
                Return _Impuesto
            End Get
            Set(ByVal Value As String)
                _Impuesto = Value
            End Set
        End Property
        Public Property TipoFactor() As String
            Get
                Return _TipoFactor
            End Get
            Set(ByVal Value As String)
                _TipoFactor = Value
            End Set
        End Property
        Public Property TasaOCuota() As String
            Get
                Return _TasaOCuota
            End Get
            Set(ByVal Value As String)
                _TasaOCuota = Value
            End Set
        End Property
        Public Property Importe() As String
            Get
                Return _Importe
            End Get
            Set(ByVal Value As String)
                _Importe = Value
            End Set
        End Property
        Public Property OperacionId() As Integer
            Get
                Return _OperacionId
            End Get
            Set(ByVal Value As Integer)
                _OperacionId = Value
            End Set
        End Property
        ''' <summary>
        ''' Constants declared without an As clause. ID maps to "NUM_DOC", while the others equal
        ''' their property names.
        ''' </summary>
        Class Fields
            Public Const ID = "NUM_DOC"
            Public Const Impuesto = "Impuesto"
            Public Const TipoFactor = "TipoFactor"
            Public Const TasaOCuota = "TasaOCuota"
            Public Const Importe = "Importe"
            Public Const OperacionId = "OperacionId"

        End Class

        ''' <summary>
        ''' Instance properties that mirror Fields one for one. A derived class can override any of
        ''' them, for example to return another column for TasaOCuota, but Fields keeps the old text
        ''' and the two would then disagree.
        ''' </summary>
        Class FieldNames
            Public Overridable ReadOnly Property ID() As String
                Get
                    Return "NUM_DOC"
                End Get
            End Property
            Public Overridable ReadOnly Property Impuesto() As String
                Get
                    Return "Impuesto"
                End Get
            End Property
            Public Overridable ReadOnly Property TipoFactor() As String
                Get
                    Return "TipoFactor"
                End Get
            End Property

            Public Overridable ReadOnly Property TasaOCuota() As String
                Get
                    Return "TasaOCuota"
                End Get
            End Property
            Public Overridable ReadOnly Property Importe() As String
                Get
                    Return "Importe"
                End Get
            End Property

            Public Overridable ReadOnly Property OperacionId() As String
                Get
                    Return "OperacionId"
                End Get
            End Property
        End Class

    End Class

End Namespace
