' Records one CFDI entry: issuer and receiver, folio, serie, UUID, send date, three status flags,
' source and destination paths, a file list and a comment. Each property only reads or writes its
' private m_ field with no checks, so Nothing strings and default dates pass through unchanged.
' The nested FieldName constants give column names that match the property names, except Id, which
' maps to NUM_DOC.
Namespace EntityObjects.Clientes.ValroNor
Public Class CLS_Bitacora_CFDI_Info
    ''' <summary>
    ''' Backing fields start at their type defaults: zero for m_Id, Nothing for every string, False
    ''' for the three flags and Date.MinValue for m_FechaEnvio until a setter runs.
    ''' </summary>
    Private m_Id As Integer
    Private m_Emisor As String
    Private m_Receptor As String
    Private m_Folio As String
    Private m_Serie As String
    Private m_UUID As String
    Private m_FechaEnvio As Date
    Private m_Recibido As Boolean
    Private m_Validado As Boolean
    Private m_Enviado As Boolean
    Private m_RutaOrigen As String
    Private m_RutaDestino As String
    Private m_Archivos As String
    Private m_Comentario As String

    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property
    Public Property Emisor As String
        Get
            Return m_Emisor
        End Get
        Set(value As String)
            m_Emisor = value
        End Set
    End Property
    Public Property Receptor As String
        Get
            Return m_Receptor
        End Get
        Set(value As String)
            m_Receptor = value
        End Set
    End Property
    Public Property Folio As String
        Get
            Return m_Folio
        End Get
        Set(value As String)
            m_Folio = value
        End Set
    End Property
    Public Property Serie As String
        Get
            Return m_Serie
        End Get
        Set(value As String)
            m_Serie = value
        End Set
    End Property
    Public Property UUID As String
        Get
            Return m_UUID
        End Get
        Set(value As String)
            m_UUID = value
        End Set
    End Property
    ''' <summary>
    ''' FechaEnvio is a non-nullable Date, so an unset send date reads back as Date.MinValue
    ''' (1/1/0001) rather than Nothing; callers must test for that value themselves.
    ''' </summary>
    Public Property FechaEnvio As Date
        Get
            Return m_FechaEnvio
        End Get
        Set(value As Date)
            m_FechaEnvio = value
        End Set
    End Property
    ''' <summary>
    ''' Recibido, Validado and Enviado are independent Booleans; nothing in this class enforces an
    ''' order between them, so any of the eight combinations can be stored.
    ''' </summary>
    Public Property Recibido As Boolean
        Get
            Return m_Recibido
        End Get
        Set(value As Boolean)
            m_Recibido = value
        End Set
    End Property
    Public Property Validado As Boolean
        Get
            Return m_Validado
        End Get
        Set(value As Boolean)
            m_Validado = value
        End Set
    End Property
    Public Property Enviado As Boolean
        Get
            Return m_Enviado
        End Get
        Set(value As Boolean)
            m_Enviado = value
        End Set
    End Property
    Public Property RutaOrigen As String
        Get
            Return m_RutaOrigen
        End Get
        Set(value As String)
            m_RutaOrigen = value
        End Set
    End Property
    Public Property RutaDestino As String
        Get
            Return m_RutaDestino
        End Get
        Set(value As String)
            m_RutaDestino = value
        End Set
    End Property
    ''' <summary>
    ''' Archivos holds a single string with no parsing here; any format for listing several items in
    ''' it is decided by the code that fills and reads it.
    ''' </summary>
    Public Property Archivos As String
        Get
            Return m_Archivos
        End Get
        Set(value As String)
            m_Archivos = value
        End Set
    End Property
    Public Property Comentario As String
        Get
            Return m_Comentario
        End Get
        Set(value As String)
            m_Comentario = value
        End Set
    End Property

    ''' <summary>
    ''' Column-name constants keyed by property name; because Id maps to NUM_DOC, code that builds
    ''' queries from these must not assume a column is named like its property.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Emisor As String = "Emisor"
        Public Const Receptor As String = "Receptor"
        Public Const Folio As String = "Folio"
        Public Const Serie As String = "Serie"
        Public Const UUID As String = "UUID"
        Public Const FechaEnvio As String = "FechaEnvio"
        Public Const Recibido As String = "Recibido"
        Public Const Validado As String = "Validado"
        Public Const Enviado As String = "Enviado"
        Public Const RutaOrigen As String = "RutaOrigen"
        Public Const RutaDestino As String = "RutaDestino"
        Public Const Archivos As String = "Archivos"
        Public Const Comentario As String = "Comentario"
    End Class

End Class
End Namespace
