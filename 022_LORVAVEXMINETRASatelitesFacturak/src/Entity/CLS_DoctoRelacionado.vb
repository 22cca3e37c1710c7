' Holds one related-document row as text and integer values, together with the column names used
' to map that row to storage. The constructor sets every String field to "" and both Integer
' fields to 0, so a new object returns no Nothing until a caller assigns one. EquivalenciaDR and
' TipoCambioDR read and write one shared field, so either name reaches the same value. Column
' names are declared twice: as constants in Fields and as overridable read-only properties in
' FieldNames. Both return the same text and must be edited together.
Namespace Entity

    Public Class CLS_DoctoRelacionado

        ''' <summary>
        ''' Row key. Both Fields.ID and FieldNames.ID map it to the column "NUM_DOC", not "ID", so a
        ''' lookup built from the property name would not match the column.
        ''' </summary>
        Private _ID As Integer
        Private _IdDocumento As String
        Private _Serie As String
        Private _Folio As String
        Private _MonedaDR As String
        ''' <summary>
        ''' Backing field for both TipoCambioDR and EquivalenciaDR, so a write through either
        ''' property is what the other one returns.
        ''' </summary>
        Private _TipoCambioDR As String

        Private _MetodoDePagoDR As String
        Private _NumParcialidad As String
        Private _ImpSaldoAnt As String
        ''' <summary>
        ''' The amount fields are plain text with no parsing, numeric check or formatting. "100",
        ''' "100.00" and "" are stored and returned exactly as given, so any arithmetic needs a
        ''' conversion by the caller.
        ''' </summary>
        Private _ImpPagado As String
        Private _ImpSaldoInsoluto As String
        Private _OperacionId As Integer
        Private _ObjetoImpDR As String

        ''' <summary>
        ''' Assigns every field explicitly so callers can compare or concatenate the strings without
        ''' a Nothing check. A 0 left in Id or OperacionId cannot be told apart from a real 0
        ''' assigned later.
        ''' </summary>
        Public Sub New()
            _ID = 0
            _IdDocumento = ""
            _Serie = ""
            _Folio = ""
            _MonedaDR = ""
            _TipoCambioDR = ""

            _MetodoDePagoDR = ""
            _NumParcialidad = ""
            _ImpSaldoAnt = ""
            _ImpPagado = ""
            _ImpSaldoInsoluto = ""
            _OperacionId = 0
            _ObjetoImpDR = ""
        End Sub

        ''' <summary>
        ''' The get/set pairs below do no trimming, validation or change notification. Whatever is
        ''' assigned, including Nothing, is exactly what later reads return.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal Value As Integer)
                _ID = Value
            End Set
        End Property
        Public Property IdDocumento() As String
            Get
                Return _IdDocumento
            End Get
            Set(ByVal Value As String)
                _IdDocumento = Value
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
        Public Property Folio() As String
            Get
                Return _Folio
            End Get
            Set(ByVal Value As String)
                _Folio = Value
            End Set
        End Property
        Public Property MonedaDR() As String
            Get
                Return _MonedaDR
            End Get
            Set(ByVal Value As String)
                _MonedaDR = Value
            End Set
        End Property
        Public Property TipoCambioDR() As String
            Get
                Return _TipoCambioDR
            End Get
            Set(ByVal Value As String)
                _TipoCambioDR = Value
            End Set
        End Property

        Public Property MetodoDePagoDR() As String
            Get
                Return _MetodoDePagoDR
            End Get
            Set(ByVal Value As String)
                _MetodoDePagoDR = Value
            End Set
        End Property
        Public Property NumParcialidad() As String
            Get
                Return _NumParcialidad
            End Get
            Set(ByVal Value As String)
                _NumParcialidad = Value
            End Set
        End Property
        Public Property ImpSaldoAnt() As String
            Get
                Return _ImpSaldoAnt
            End Get
            Set(ByVal Value As String)
                _ImpSaldoAnt = Value
            End Set
        End Property
        Public Property ImpPagado() As String
            Get
                Return _ImpPagado
            End Get
            Set(ByVal Value As String)
                _ImpPagado = Value
            End Set
        End Property
        Public Property ImpSaldoInsoluto() As String
            Get
                Return _ImpSaldoInsoluto
            End Get
            Set(ByVal Value As String)
                _ImpSaldoInsoluto = Value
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
        ''' Declared without empty parentheses, unlike the properties above; VB treats both forms
        ''' the same. Its backing field still starts as "" from the constructor.
        ''' </summary>
        Public Property ObjetoImpDR As String
            Get
                Return _ObjetoImpDR
            End Get
            Set(value As String)
                _ObjetoImpDR = value
            End Set
        End Property

        'Obsoletos
        Public Property EquivalenciaDR As String
            Get
                ' Returns _TipoCambioDR itself. For example, after TipoCambioDR = "17.5",
                ' EquivalenciaDR also reads "17.5".
                Return _TipoCambioDR
            End Get
            Set(value As String)
                ' Overwrites the value TipoCambioDR returns, because this property has no field of
                ' its own.
                _TipoCambioDR = value
            End Set
        End Property

        ''' <summary>
        ''' Column names as constants, usable without an instance. Constants are copied into the
        ''' code that references them, so a changed string reaches other assemblies only after they
        ''' are rebuilt.
        ''' </summary>
        Class Fields
            Public Const ID = "NUM_DOC"
            Public Const IdDocumento = "IdDocumento"
            Public Const Serie = "Serie"
            Public Const Folio = "Folio"
            Public Const MonedaDR = "MonedaDR"
            Public Const TipoCambioDR = "TipoCambioDR"
            Public Const MetodoDePagoDR As String = "MetodoDePagoDR"
            Public Const NumParcialidad As String = "NumParcialidad"
            Public Const ImpSaldoAnt As String = "ImpSaldoAnt"
            Public Const ImpPagado As String = "ImpPagado"
            Public Const ImpSaldoInsoluto As String = "ImpSaldoInsoluto"
            Public Const OperacionId As String = "OperacionId"
            Public Const ObjetoImpDR As String = "ObjetoImpDR"

        End Class

        ''' <summary>
        ''' Returns the same names as Fields, but as Overridable instance properties, so a derived
        ''' class can return a different column name. Using them needs an instance: New
        ''' FieldNames().ID gives "NUM_DOC". If an override changes a name, Fields and FieldNames no
        ''' longer agree.
        ''' </summary>
        Class FieldNames
            Public Overridable ReadOnly Property ID() As String
                Get
                    Return "NUM_DOC"
                End Get
            End Property

            Public Overridable ReadOnly Property IdDocumento() As String
                Get
                    Return "IdDocumento"
                End Get
            End Property
            Public Overridable ReadOnly Property Serie() As String
                Get
                    Return "Serie"
                End Get
            End Property
            Public Overridable ReadOnly Property Folio() As String
                Get
                    Return "Folio"
                End Get
            End Property

            Public Overridable ReadOnly Property MonedaDR() As String
                Get
                    Return "MonedaDR"
                End Get
            End Property
            Public Overridable ReadOnly Property TipoCambioDR() As String
                Get
                    Return "TipoCambioDR"
                End Get
            End Property
            Public Overridable ReadOnly Property MetodoDePagoDR As String
                Get
                    Return "MetodoDePagoDR"
                End Get

            End Property
            Public Overridable ReadOnly Property NumParcialidad As String
                Get
                    Return "NumParcialidad"
                End Get
            End Property

            Public Overridable ReadOnly Property ImpSaldoAnt As String
                Get
                    Return "ImpSaldoAnt"
                End Get
            End Property
            Public Overridable ReadOnly Property ImpPagado As String
                Get
                    Return "ImpPagado"
                End Get
            End Property
            Public Overridable ReadOnly Property ImpSaldoInsoluto As String
                Get
                    Return "ImpSaldoInsoluto"
                End Get
            End Property
            Public Overridable ReadOnly Property OperacionId As String
                Get
                    Return "OperacionId"
                End Get
            End Property
            Public Overridable ReadOnly Property ObjetoImpDR As String
                Get
                    Return "ObjetoImpDR"
                End Get
            End Property

        End Class

    End Class

End Namespace
