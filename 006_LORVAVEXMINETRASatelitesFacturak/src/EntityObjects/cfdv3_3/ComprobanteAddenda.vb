Imports System.Xml

Namespace EntityObjects.cfdv3_3
    ''' <summary>
    ''' Holds the addenda block as raw XML elements. Partner-specific content can round-trip without
    ''' a typed class for it.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0")> _
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1034:NestedTypesShouldNotBeVisible")> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteAddenda

        ''' <summary>
        ''' Every child element that maps to no other member is stored here, in document order.
        ''' </summary>
        Private anyField As List(Of XmlElement)

        Public Sub New()
            MyBase.New()
            ' Starts empty rather than Nothing, so callers can add elements right after
            ' construction.
            Me.anyField = New List(Of XmlElement)()
        End Sub

        ''' <summary>
        ''' XmlAnyElement has no name here, so child elements of any name or namespace are collected
        ''' into this list on load and written back on save.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)> _
        Public Property Any() As List(Of XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(value As List(Of XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region " Serializar a xml "

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            ' The text is read back with a StreamReader, which decodes with the same encoding unless
            ' a byte order mark names another encoding.
            Dim returnValue As String

            Try

                ' Create a new stream 
                memoryStream = New System.IO.MemoryStream()

                ' The encoding sets both the bytes written to the stream and the encoding named in
                ' the XML declaration.
                Dim settings As New XmlWriterSettings()
                settings.Encoding = encoding

                ' Declare a WriterXml
                Dim xmlWriter As XmlWriter = XmlWriter.Create(memoryStream, settings)

                ' Generate the xml
                Serializer.Serialize(xmlWriter, Me)

                ' set the position to 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' Create a StreamReader
                streamReader = New System.IO.StreamReader(memoryStream, encoding)

                ' Get the data from the Stream Reader
                returnValue = streamReader.ReadToEnd()

            Finally

                ' Release the StreamReader object
                If (streamReader IsNot Nothing) Then
                    ' Disposing the reader also closes the memory stream. The second Dispose below
                    ' does no harm because Dispose may be called more than once.
                    streamReader.Dispose()
                End If

                ' Release the MemoryStream object
                If (memoryStream IsNot Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

            ' Reached only when serialization succeeded. Any exception from the serializer passes
            ' to the caller.
            Return returnValue

        End Function

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(Text.Encoding.UTF8)
        End Function
#End Region

#Region " Deserializar "

        ''' <summary>
        '''   Deserializes a ComprobanteAddenda object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteAddenda object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As System.Exception) As Boolean

            ' Outputs are cleared first. On False, obj is Nothing and exception holds the cause,
            ' so this overload never throws.
            exception = Nothing
            obj = Nothing

            Try
                obj = ComprobanteAddenda.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteAddenda object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteAddenda object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteAddenda) As Boolean
            ' The failure detail is dropped, and only the Boolean reports the outcome.
            Dim ex As System.Exception = Nothing
            Return ComprobanteAddenda.Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteAddenda object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteAddenda object</returns>
        Public Overloads Shared Function Deserialize(xml As String) As ComprobanteAddenda

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                stringReader = New System.IO.StringReader(xml)
                ' A Nothing xml makes the StringReader constructor throw ArgumentNullException.
                ' Malformed XML or an unexpected root element makes Deserialize throw
                ' InvalidOperationException.
                Return CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ComprobanteAddenda)
            Finally
                If (stringReader IsNot Nothing) Then
                    stringReader.Dispose()
                End If
            End Try

        End Function

#End Region

#Region " Guardar en archivo/LoadFromFile "

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean

            ' Errors from serializing or writing come back through exception instead of
            ' propagating.
            exception = Nothing

            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Sub SaveToFile(fileName As String)
            SaveToFile(fileName, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        '''   Serializes current ComprobanteAddenda object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)

            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize(encoding)
                ' False overwrites an existing file instead of appending to it.
                streamWriter = New System.IO.StreamWriter(fileName, False, encoding)
                ' WriteLine leaves a line break after the XML.
                streamWriter.WriteLine(xmlString)
                ' Close flushes the text. The Dispose in Finally then matters only if the write
                ' threw.
                streamWriter.Close()
            Finally
                If (streamWriter IsNot Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteAddenda, ByRef exception As Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        ''' <summary>
        '''   Deserializes xml markup from file into an ComprobanteAddenda object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteAddenda object</param>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
            Dim ex As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes xml markup from file into an ComprobanteAddenda object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteAddenda object</returns>
        Public Shared Function LoadFromFile(fileName As String) As ComprobanteAddenda
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' All other LoadFromFile overloads end here, with UTF-8 as their default encoding.
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteAddenda

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            Try
                ' FileMode.Open requires an existing file, so a missing file throws
                ' FileNotFoundException.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' A byte order mark in the file takes precedence over the encoding argument.
                streamReader = New System.IO.StreamReader(fileStream, encoding)
                Dim xmlobj As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()
                Return ComprobanteAddenda.Deserialize(xmlobj)

            Finally
                If (fileStream IsNot Nothing) Then
                    fileStream.Dispose()
                End If
                If (streamReader IsNot Nothing) Then
                    streamReader.Dispose()
                End If
            End Try

        End Function

#End Region

#Region " Propiedades "
        ''' <summary>
        '''   Serializer 
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get

                ' Built once on first use and kept in sSerializer for every later call.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
                End If

                Return sSerializer

            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
#End Region

    End Class
End Namespace
