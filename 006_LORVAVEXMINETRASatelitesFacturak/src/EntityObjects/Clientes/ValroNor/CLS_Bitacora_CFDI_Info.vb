' Defines a plain record holding sender, receiver, folio, series, UUID, paths and three status
' flags, and a settings store that round-trips a GeneralConfig object through XmlSerializer.
' LoadConfig and SaveConfig share only FileName and Environment.CurrentDirectory, so both reach
' the same file only while the working directory does not change between calls. LoadConfig always
' returns a usable object and falls back to defaults when the file is absent. SaveConfig replaces
' the whole file on each call. Both wrap any failure in a plain Exception whose message starts
' with the method name.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace EntityObjects.Clientes.ValroNor
    ''' <summary>
    ''' A record with explicit backing fields and no logic. The three Boolean flags are independent,
    ''' so nothing here stops Enviado from being True while Recibido is False.
    ''' </summary>
    Public Class CLS_Bitacora_CFDI_Info

#Region "Propiedades"
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property
        Private m_Id As Integer

        Public Property Emisor As String
            Get
                Return m_Emisor
            End Get
            Set(value As String)
                m_Emisor = value
            End Set
        End Property
        Private m_Emisor As String

        Public Property Receptor As String
            Get
                Return m_Receptor
            End Get
            Set(value As String)
                m_Receptor = value
            End Set
        End Property
        Private m_Receptor As String

        Public Property Folio As String
            Get
                Return m_Folio
            End Get
            Set(value As String)
                m_Folio = value
            End Set
        End Property
        Private m_Folio As String

        Public Property Serie As String
            Get
                Return m_Serie
            End Get
            Set(value As String)
                m_Serie = value
            End Set
        End Property
        Private m_Serie As String

        Public Property UUID As String
            Get
                Return m_UUID
            End Get
            Set(value As String)
                m_UUID = value
            End Set
        End Property
        Private m_UUID As String

        ''' <summary>
        ''' Date is a value type, so an entry whose FechaEnvio is never assigned holds Date.MinValue
        ''' rather than Nothing.
        ''' </summary>
        Public Property FechaEnvio As Date
            Get
                Return m_FechaEnvio
            End Get
            Set(value As Date)
                m_FechaEnvio = value
            End Set
        End Property
        Private m_FechaEnvio As Date

        Public Property Recibido As Boolean
            Get
                Return m_Recibido
            End Get
            Set(value As Boolean)
                m_Recibido = value
            End Set
        End Property
        Private m_Recibido As Boolean

        Public Property Validado As Boolean
            Get
                Return m_Validado
            End Get
            Set(value As Boolean)
                m_Validado = value
            End Set
        End Property
        Private m_Validado As Boolean

        Public Property Enviado As Boolean
            Get
                Return m_Enviado
            End Get
            Set(value As Boolean)
                m_Enviado = value
            End Set
        End Property
        Private m_Enviado As Boolean

        Public Property RutaOrigen As String
            Get
                Return m_RutaOrigen
            End Get
            Set(value As String)
                m_RutaOrigen = value
            End Set
        End Property
        Private m_RutaOrigen As String

        Public Property RutaDestino As String
            Get
                Return m_RutaDestino
            End Get
            Set(value As String)
                m_RutaDestino = value
            End Set
        End Property
        Private m_RutaDestino As String

        ''' <summary>
        ''' A single string rather than a list, so how several file names are packed into it is
        ''' decided by whatever code sets it.
        ''' </summary>
        Public Property Archivos As String
            Get
                Return m_Archivos
            End Get
            Set(value As String)
                m_Archivos = value
            End Set
        End Property
        Private m_Archivos As String

        Public Property Comentario As String
            Get
                Return m_Comentario
            End Get
            Set(value As String)
                m_Comentario = value
            End Set
        End Property
        Private m_Comentario As String

        Public Class FieldName
            ''' <summary>
            ''' Only Id maps to a different name ("NUM_DOC"); every other constant equals its
            ''' property name.
            ''' </summary>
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

#End Region

    End Class

    ''' <summary>
    ''' Settings kept as a single XML file, TorlaTia.xml, in the process working directory.
    ''' </summary>
    Public Class CLS_TorlaTia_Info

#Region "Miembros"
        Public Const FileName As String = "TorlaTia.xml"

#End Region
#Region "Métodos"
        ''' <summary>
        ''' Returns the deserialized settings, or a new GeneralConfig with default values when the
        ''' file does not exist. StreamReader detects the UTF-8 byte order mark that SaveConfig
        ''' writes.
        ''' </summary>
        Public Shared Function LoadConfig() As GeneralConfig
            Try
                Dim Result As GeneralConfig = Nothing
                ' Resolved against the working directory on each call, so starting the process
                ' from another folder reads a different file or none at all.
                Dim FilePath As String = Path.Combine(Environment.CurrentDirectory, FileName)
                If File.Exists(FilePath) Then
                    Using stReader As New StreamReader(FilePath)
                        Dim xSerial As New Xml.Serialization.XmlSerializer(GetType(GeneralConfig))
                        Result = CType(xSerial.Deserialize(stReader), GeneralConfig)
                    End Using
                End If

                ' Covers only the missing-file case. A file that exists but cannot be parsed makes
                ' Deserialize throw, and the Catch below handles it.
                If Result Is Nothing Then
                    Result = New GeneralConfig
                End If

                Return Result
            Catch ex As Exception
                ' Callers get a plain Exception carrying only the original message prefixed with
                ' "LoadConfig: ". They cannot catch specific types such as IOException or the
                ' InvalidOperationException that XmlSerializer raises for bad XML.
                Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Serializes into memory first and writes the bytes in one call, so a failure during
        ''' serialization leaves any existing file as it was. Passing Nothing fails at
        ''' Config.GetType and surfaces as "SaveConfig: ...".
        ''' </summary>
        Public Shared Sub SaveConfig(Config As GeneralConfig)
            Try
                Using mstStream As New MemoryStream
                    Using sWriter As New StreamWriter(mstStream, Encoding.UTF8)
                        Dim xSerial As New XmlSerializer(Config.GetType)
                        xSerial.Serialize(sWriter, Config)
                        Dim myText As String = Encoding.UTF8.GetString(mstStream.ToArray)
                        ' WriteAllBytes creates or fully replaces the file. Because Encoding.UTF8
                        ' is given to the StreamWriter, the bytes begin with the UTF-8 preamble.
                        File.WriteAllBytes(Path.Combine(Environment.CurrentDirectory, FileName), mstStream.ToArray)
                    End Using
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("SaveConfig: {0}", ex.Message))
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Shape of TorlaTia.xml. XmlSerializer needs public read/write properties and a
        ''' parameterless constructor. Renaming a property changes its element name, and files saved
        ''' earlier lose that value on load.
        ''' </summary>
        Public Class GeneralConfig
            Public Property EnableValInterna As Boolean

            Public Property AdjustMessajes As Boolean

            Public Property PdfSearchTextInImages As Boolean

            Public Property InputDirectory As String

            ''' <summary>
            ''' Defaults to 0 when the element is absent from the file, and no range is enforced
            ''' here.
            ''' </summary>
            Public Property FirstRow As Integer

            Public Property CodeField As String

            ''' <summary>
            ''' Starts as an empty list, so a file without this element still yields a list that is
            ''' not Nothing.
            ''' </summary>
            Public Property BindingFieldsList As List(Of BindingField) = New List(Of BindingField)

            Public Property MultiCompanyGroup As String

        End Class

        ''' <summary>
        ''' One entry of BindingFieldsList, pairing two names as plain strings. Nothing here checks
        ''' for duplicates or empty values.
        ''' </summary>
        Public Class BindingField

            Public Property FieldName As String

            Public Property BindingFieldName As String

        End Class

    End Class
End Namespace
