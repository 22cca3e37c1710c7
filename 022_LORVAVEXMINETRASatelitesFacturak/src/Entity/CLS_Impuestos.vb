' Groups the tax totals of one record with two child lists, one of CLS_Retencion items and one of
' CLS_Traslado items. The constructor sets the totals to "" and creates both lists empty, so
' callers can Add items straight away. Fields and FieldNames name only the scalar columns; the
' list items take their column names from their own classes.
Imports System

Namespace Entity

    Public Class CLS_Impuestos

        Private _ID As Integer
        ''' <summary>
        ''' The totals are text, not numbers. Nothing here sums the list items into them, so a
        ''' caller that adds a CLS_Retencion must update TotalImpuestosRetenidos itself if the two
        ''' are to agree.
        ''' </summary>
        Private _TotalImpuestosRetenidos As String
        Private _TotalImpuestosTrasladados As String
        Private _Retenciones As List(Of CLS_Retencion)
        Private _Traslados As List(Of CLS_Traslado)
        Private _OperacionId As Integer

        Public Sub New()
            _ID = 0
            _TotalImpuestosRetenidos = ""
            _TotalImpuestosTrasladados = ""
            ' Each instance gets its own new lists, so two CLS_Impuestos objects share a list only
            ' if a caller assigns the same list to both through the setters.
            _Retenciones = New List(Of CLS_Retencion)
            _Traslados = New List(Of CLS_Traslado)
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

        Public Property TotalImpuestosRetenidos As String
            Get
                Return _TotalImpuestosRetenidos
            End Get
            Set(value As String)
                _TotalImpuestosRetenidos = value
            End Set
        End Property
        Public Property TotalImpuestosTrasladados As String
            Get
                Return _TotalImpuestosTrasladados
            End Get
            Set(value As String)
                _TotalImpuestosTrasladados = value
            End Set
        End Property
        Public Property Retenciones As List(Of CLS_Retencion)
            Get
                Return _Retenciones
            End Get
            Set(value As List(Of CLS_Retencion))
                ' Stores the given list reference rather than copying its items, so later changes
                ' to the caller's list also show here. Assigning Nothing undoes the constructor's
                ' empty list, and a later Add on Retenciones would then throw
                ' NullReferenceException.
                _Retenciones = value
            End Set
        End Property
        Public Property Traslados As List(Of CLS_Traslado)
            Get
                Return _Traslados
            End Get
            Set(value As List(Of CLS_Traslado))
                ' Same reference semantics as Retenciones: the list is shared, not copied, and
                ' Nothing is accepted without a check.
                _Traslados = value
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

        Class Fields
            Public Const ID = "NUM_DOC"
            Public Const TotalImpuestosRetenidos As String = "TotalImpuestosRetenidos"
            Public Const TotalImpuestosTrasladados As String = "TotalImpuestosTrasladados"
            Public Const OperacionId As String = "OperacionId"

        End Class

        Class FieldNames
            Public Overridable ReadOnly Property ID() As String
                Get
                    Return "NUM_DOC"
                End Get
            End Property
            Public Overridable ReadOnly Property TotalImpuestosRetenidos As String
                Get
                    Return "TotalImpuestosRetenidos"
                End Get
            End Property
            Public Overridable ReadOnly Property TotalImpuestosTrasladados As String
                Get
                    Return "TotalImpuestosTrasladados"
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
