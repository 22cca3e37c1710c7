' Holds one log entry as settable properties: an event label, a user, an origin, event and import
' dates, file names, XML text, a message and two integer references. EventType gathers the event
' labels as string constants. DataBaseFieldName and FieldNames each give every property's key,
' once as constants and once as overridable getters repeating the same literals. Usuario is keyed
' "gUsuario" in both maps, unlike the other properties, whose key equals their name.
Namespace Entity
Public Class CLS_BitacoraInfo

    ''' <summary>
    ''' The values are readable text with accents and spaces, so comparisons against Evento should
    ''' use these constants rather than retyped literals; "Importación" and "Importacion" differ
    ''' under ordinal comparison.
    ''' </summary>
    Public Class EventType
        Public Const Importacion = "Importación"
        Public Const ImportacionWeb = "Importación Web"
        Public Const EnvioAZalrevik = "Envío a Zalrevik"
        Public Const PublicacionFormato = "Publicacion de formato"
        Public Const PublicacionReporte = "Publicacion de reporte"
        Public Const CambiarAgrupacion = "Cambiar agrupación"
        Public Const CambiarMesoAño = "Cambiar de mes o año"
        Public Const DescargarXML = "Descargas de XML"
        Public Const DescargasDePDF = "Descargas de PDF"
        Public Const EliminarAgrupacion = "Eliminar agrupación"
        Public Const EditarAgrupacion = "Editar agrupación"
        Public Const AgregarAgrupacion = "Agregar agrupación"
        ''' <summary>
        ''' Constant name and stored text differ: Cancelar holds "Canceladas".
        ''' </summary>
        Public Const Cancelar = "Canceladas"
        Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Same keys as FieldNames, kept as separate literals; changing a key means editing both
    ''' classes.
    ''' </summary>
    Public Class DataBaseFieldName
        Public Const Id As String = "Num_Doc"
        Public Const FechaImportacion As String = "FechaImportacion"
        Public Const FileName As String = "FileName"
        Public Const FullFileName As String = "FullFileName"
        Public Const XML As String = "XML"
        Public Const Message As String = "Message"
        Public Const IdgMaestra As String = "IdgMaestra"
        Public Const Origen As String = "Origen"
        ''' <summary>
        ''' The key differs from the property name, so matching keys to properties by name alone
        ''' would not find this field.
        ''' </summary>
        Public Const Usuario As String = "gUsuario"
        Public Const Evento As String = "Evento"
        Public Const FechaDeEvento As String = "FechaDeEvento"
        Public Const SolicitudId As String = "SolicitudId"
        Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Instance getters are Overridable, letting a subclass substitute the key for any single
    ''' property.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "Num_Doc"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaImportacion() As String
            Get
                Return "FechaImportacion"
            End Get
        End Property

        Public Overridable ReadOnly Property FileName() As String
            Get
                Return "FileName"
            End Get
        End Property

        Public Overridable ReadOnly Property FullFileName() As String
            Get
                Return "FullFileName"
            End Get
        End Property

        Public Overridable ReadOnly Property XML() As String
            Get
                Return "XML"
            End Get
        End Property
        Public Overridable ReadOnly Property Message() As String
            Get
                Return "Message"
            End Get
        End Property

        Public Overridable ReadOnly Property IdgMaestra() As String
            Get
                Return "IdgMaestra"
            End Get
        End Property
        Public Overridable ReadOnly Property Origen() As String
            Get
                Return "Origen"
            End Get
        End Property

        Public Overridable ReadOnly Property Usuario() As String
            Get
                Return "gUsuario"
            End Get
        End Property

        Public Overridable ReadOnly Property Evento() As String
            Get
                Return "Evento"
            End Get
        End Property

        Public Overridable ReadOnly Property FechaDeEvento() As String
            Get
                Return "FechaDeEvento"
            End Get
        End Property
        Public Overridable ReadOnly Property SolicitudId() As String
            Get
                Return "SolicitudId"
            End Get
        End Property
        Sub New()

        End Sub
    End Class
    Sub New()
    End Sub
    Public Property Id() As Integer
    ''' <summary>
    ''' Date properties hold Date.MinValue until assigned, which callers may need to treat as "no
    ''' date".
    ''' </summary>
    Public Property FechaDeEvento() As Date
    Public Property Evento() As String
    Public Property Usuario() As String
    Public Property Origen() As String
    Public Property FechaImportacion() As Date
    Public Property FileName() As String
    Public Property FullFileName() As String
    Public Property XML() As String
    Public Property Message() As String
    ''' <summary>
    ''' IdgMaestra and SolicitudId are plain Integers defaulting to 0; they cannot hold Nothing.
    ''' </summary>
    Public Property IdgMaestra() As Integer
    Public Property SolicitudId() As Integer

End Class
End Namespace
