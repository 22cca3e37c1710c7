' Carries one monitor setting as plain values: a day count, an hour held as a full Date, a start
' date and an end date, and a Boolean flag. FieldName names the column for each, and no rule here
' ties the dates together.
Namespace Entities.Zalrevik
    Public Class CLS_MonitorWSAlenInfo
        ''' <summary>
        ''' Dias defaults to 0 and is not range-checked, so a zero or negative count passes through
        ''' unchanged.
        ''' </summary>
        Private _Dias As Integer
        Public Property Dias() As Integer
            Get
                Return _Dias
            End Get
            Set(ByVal value As Integer)
                _Dias = value
            End Set
        End Property
        ''' <summary>
        ''' Hora is a Date, so it holds a date part as well as a time; whatever reads it decides
        ''' which part counts.
        ''' </summary>
        Private _Hora As Date
        Public Property Hora() As Date
            Get
                Return _Hora
            End Get
            Set(ByVal value As Date)
                _Hora = value
            End Set
        End Property
        Private _FechaInicio As Date
        Public Property FechaInicio() As Date
            Get
                Return _FechaInicio
            End Get
            Set(ByVal value As Date)
                _FechaInicio = value
            End Set
        End Property
        Private _FechaFin As Date
        Public Property FechaFin() As Date
            Get
                Return _FechaFin
            End Get
            Set(ByVal value As Date)
                _FechaFin = value
            End Set
        End Property
        ''' <summary>
        ''' Automatico is False until a caller sets it.
        ''' </summary>
        Private _Automatico As Boolean
        Public Property Automatico() As Boolean
            Get
                Return _Automatico
            End Get
            Set(ByVal value As Boolean)
                _Automatico = value
            End Set
        End Property
        Class FieldName
            Public Const Dias As String = "Dias"
            Public Const Hora As String = "Hora"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const Automatico As String = "Automatico"
        End Class
    End Class
End Namespace
