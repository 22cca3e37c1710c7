' Holds one tax entry: a tax code and an amount, both as text, plus an operation number and its
' column names. The constructor sets the strings to "" and the integers to 0, so no property
' returns Nothing unless a caller assigns it. Fields gives the column names as constants, and
' FieldNames returns the same text through overridable properties, so both need editing together.
Imports System

Namespace Entity

    Public Class CLS_Retencion

        Private _ID As Integer
        Private _Impuesto As String
        ''' <summary>
        ''' The amount is kept as text exactly as given, so "16" and "16.00" stay distinct values.
        ''' No parsing or rounding happens here.
        ''' </summary>
        Private _Importe As String
        Private _OperacionId As Integer

        Public Sub New()
            _ID = 0
            _Impuesto = ""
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
        ''' ID maps to the column "NUM_DOC"; every other constant equals its property name.
        ''' </summary>
        Class Fields
            Public Const ID As String = "NUM_DOC"
            Public Const Impuesto As String = "Impuesto"
            Public Const Importe As String = "Importe"
            Public Const OperacionId As String = "OperacionId"

        End Class

        ''' <summary>
        ''' Instance mirror of Fields. A derived class may override a name, after which the
        ''' constants in Fields no longer match it.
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
