' Holds a time zone identifier and its time zone text as two unvalidated strings. FieldName gives
' both names as constants.
Namespace EntityObjects
Public Class CLS_CFDIZonaHorariaInfo
    Private _Identificador As String
    Private _ZonaHoraria As String

    Public Property Identificador() As String
        Get
            Return _Identificador
        End Get
        Set(ByVal value As String)
            _Identificador = value
        End Set
    End Property

    Public Property ZonaHoraria() As String
        Get
            Return _ZonaHoraria
        End Get
        Set(ByVal value As String)
            _ZonaHoraria = value
        End Set
    End Property

    Public Class FieldName
        Public Const Identificador As String = "Identificador"
        Public Const ZonaHoraria As String = "ZonaHoraria"
    End Class
End Class
End Namespace
