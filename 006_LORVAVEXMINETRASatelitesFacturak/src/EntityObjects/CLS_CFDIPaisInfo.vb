' Holds one country catalog entry as six string properties over private fields. FieldName repeats
' every property name as a constant. Nothing here applies the format or validation strings; they
' are only stored.
Namespace EntityObjects
Public Class CLS_CFDIPaisInfo
    Private _Clave As String
    Private _Descripcion As String
    ''' <summary>
    ''' FormatoCP holds a postal-code format description as text. No code here checks a postal code
    ''' against it.
    ''' </summary>
    Private _FormatoCP As String
    ''' <summary>
    ''' FormatoIdentidadTributaria and ValidacionIdentidadTributaria are stored as given and not
    ''' compiled or tested.
    ''' </summary>
    Private _FormatoIdentidadTributaria As String
    Private _ValidacionIdentidadTributaria As String
    ''' <summary>
    ''' Agrupaciones is one string. Any list it contains is not split here.
    ''' </summary>
    Private _Agrupaciones As String

    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property FormatoCP() As String
        Get
            Return _FormatoCP
        End Get
        Set(ByVal value As String)
            _FormatoCP = value
        End Set
    End Property

    Public Property FormatoIdentidadTributaria() As String
        Get
            Return _FormatoIdentidadTributaria
        End Get
        Set(ByVal value As String)
            _FormatoIdentidadTributaria = value
        End Set
    End Property

    Public Property ValidacionIdentidadTributaria() As String
        Get
            Return _ValidacionIdentidadTributaria
        End Get
        Set(ByVal value As String)
            _ValidacionIdentidadTributaria = value
        End Set
    End Property

    Public Property Agrupaciones() As String
        Get
            Return _Agrupaciones
        End Get
        Set(ByVal value As String)
            _Agrupaciones = value
        End Set
    End Property

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const FormatoCP As String = "FormatoCP"
        Public Const FormatoIdentidadTributaria As String = "FormatoIdentidadTributaria"
        Public Const ValidacionIdentidadTributaria As String = "ValidacionIdentidadTributaria"
        Public Const Agrupaciones As String = "Agrupaciones"
    End Class
End Class
End Namespace
