' Loads and saves a GeneralConfig settings object as XML in TorlaTia.xml under the process's
' current directory. LoadConfig falls back to a default GeneralConfig when the file is absent,
' while SaveConfig serializes into a UTF-8 memory stream and then writes those bytes to the file;
' both rewrap errors with their method name.
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.Clientes.ValroNor
Public Class CLS_TorlaTia_Info
    ''' <summary>
    ''' Resolved against Environment.CurrentDirectory, not the executable folder, so which file is
    ''' used depends on the working directory at call time.
    ''' </summary>
    Public Const FileName As String = "TorlaTia.xml"

    Public Class GeneralConfig
        Public Property EnableValInterna As Boolean
        Public Property AdjustMessajes As Boolean
        Public Property PdfSearchTextInImages As Boolean
        Public Property InputDirectory As String
        Public Property FirstRow As Integer
        Public Property CodeField As String
        ''' <summary>
        ''' Starts as an empty list, so a freshly built config never has Nothing here.
        ''' </summary>
        Public Property BindingFieldsList As New List(Of BindingField)
        Public Property MultiCompanyGroup As String
    End Class
    Public Class BindingField
        Public Property FieldName As String
        Public Property BindingFieldName As String
    End Class

    Public Shared Function LoadConfig() As GeneralConfig
        Try
            Dim Config As GeneralConfig = Nothing
            Dim filePath As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, FileName)
            ' A missing file is not an error; Config stays Nothing and is replaced by defaults
            ' below.
            If System.IO.File.Exists(filePath) = False Then
            Else
                Using XMLSR = New System.IO.StreamReader(filePath)
                    Dim XMLS = New XmlSerializer(GetType(GeneralConfig))
                    Config = DirectCast(XMLS.Deserialize(XMLSR), GeneralConfig)
                End Using

            End If
            If Config Is Nothing Then
                Config = New GeneralConfig

            End If
            Return Config

        Catch ex As Exception
            ' The original exception type is lost: callers receive a plain Exception whose message
            ' is prefixed with LoadConfig:.
            Throw New Exception($"LoadConfig: {ex.Message}")
        End Try
    End Function

    Public Shared Sub SaveConfig(ByVal Config As GeneralConfig)
        Try
            Using XMLMS As New MemoryStream
                Using XMLWSR As New StreamWriter(XMLMS, System.Text.Encoding.UTF8)
                    Dim XMLS As XmlSerializer = New XmlSerializer(Config.GetType)
                    XMLS.Serialize(XMLWSR, Config)
                    Dim xmlString As String = System.Text.Encoding.UTF8.GetString(XMLMS.ToArray)
                    Dim filePath As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, FileName)
                    ' Writes the whole buffer, replacing any existing file at that path.
                    IO.File.WriteAllBytes(filePath, XMLMS.ToArray)
                End Using
            End Using
        Catch ex As Exception
            Throw New Exception($"SaveConfig: {ex.Message}")

        End Try
    End Sub
End Class
End Namespace
