' Holds one tax catalog entry: key, description, and the retention, transfer and local-or-federal
' indicators. All five are strings over private fields. FieldName mirrors the property names as
' constants.
Namespace EntityObjects
Public Class CLS_CFDIAImpuestoInfo
    Private _Clave As String
    Private _Descripcion As String
    ''' <summary>
    ''' Retencion and Traslado stay as text and are never converted to Boolean. Code testing them
    ''' must compare against the exact stored string, including its case.
    ''' </summary>
    Private _Retencion As String
    Private _Traslado As String
    ''' <summary>
    ''' LocalFederal is likewise raw text, with no check that it holds one of a fixed set of values.
    ''' </summary>
    Private _LocalFederal As String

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

    Public Property Retencion() As String
        Get
            Return _Retencion
        End Get
        Set(ByVal value As String)
            _Retencion = value
        End Set
    End Property

    Public Property Traslado() As String
        Get
            Return _Traslado
        End Get
        Set(ByVal value As String)
            _Traslado = value
        End Set
    End Property

    Public Property LocalFederal() As String
        Get
            Return _LocalFederal
        End Get
        Set(ByVal value As String)
            _LocalFederal = value
        End Set
    End Property


    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Retencion As String = "Retencion"
        Public Const Traslado As String = "Traslado"
        Public Const LocalFederal As String = "LocalFederal"
    End Class
End Class
End Namespace
