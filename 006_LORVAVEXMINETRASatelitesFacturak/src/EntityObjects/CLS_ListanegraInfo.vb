' Describes one RFC list entry, with FieldName giving each property's string key and "NUM_DOC"
' keying the Id.
Namespace EntityObjects
Public Class CLS_ListanegraInfo

    ''' <summary>
    ''' Members start at 1, so the default 0 matches no member; the Tipo property is a String, not
    ''' this enum.
    ''' </summary>
    Public Enum TipoLista
        Incumplidos = 1
        NoLocalizados = 2
        Presuntos = 3
        Definitivos = 4
        Desvirtuaron = 5
    End Enum

    Public Class FieldName

        Public Const ID As String = "NUM_DOC"
        Public Const RFC As String = "RFC"
        Public Const Nombre As String = "Nombre"
        Public Const Tipo As String = "Tipo"

    End Class

    Public Property Id As Integer
    Public Property RFC As String
    ''' <summary>
    ''' These public fields back Nombre and Tipo, so writing the field or the property changes the
    ''' same value.
    ''' </summary>
    Public _Nombre As String
    Public _Tipo As String

    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property

    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            _Tipo = value
        End Set
    End Property

End Class
End Namespace
