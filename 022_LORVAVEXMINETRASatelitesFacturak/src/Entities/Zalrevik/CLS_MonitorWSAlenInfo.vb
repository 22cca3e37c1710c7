' Holds monitor schedule settings: a day count, a time of day, a start and end date and an
' automatic flag. FieldName gives the stored field name for each property, each equal to the
' property name.
Namespace Entities.Zalrevik
    Public Class CLS_MonitorWSAlenInfo

        Public Class FieldName
            Public Const Dias As String = "Dias"
            Public Const Hora As String = "Hora"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const Automatico As String = "Automatico"
        End Class


        Public Property Dias As Integer
        Public Property Hora As DateTime
        Public Property FechaInicio As DateTime
        Public Property FechaFin As DateTime
        Public Property Automatico As Boolean


    End Class
End Namespace
