' Keeps three text values in read-write properties over private fields, with FieldName holding a
' constant per property that repeats its name.
Namespace EntityObjects
Public Class CLS_CFDIPatenteAduanalInfo

    Private _Clave As String
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    ''' <summary>
    ''' Both validity bounds are plain Strings, so nothing here parses them or checks that the start
    ''' comes before the end.
    ''' </summary>
    Private _InicioVigencia As String
    Public Property InicioVigencia() As String
        Get
            Return _InicioVigencia
        End Get
        Set(ByVal value As String)
            _InicioVigencia = value
        End Set
    End Property

    Private _FinVigencia As String
    Public Property FinVigencia() As String
        Get
            Return _FinVigencia
        End Get
        Set(ByVal value As String)
            _FinVigencia = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave = "Clave"
        Public Const InicioVigencia = "InicioVigencia"
        Public Const FinVigencia = "FinVigencia"
    End Class
End Class
End Namespace
