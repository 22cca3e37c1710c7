Option Strict Off
Imports System.Xml.Serialization

Namespace EntityObjects.XMLPelriVia
    'NOTA: El código generado puede requerir al menos .NET Framework 4.5 o .NET Core/Standard 2.0.
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteImpuestosTrasladosTraslado

        ''' <summary>
        ''' One transferred-tax line. impuesto, tasa and importe are written as attributes of a
        ''' single element. All three are kept as text, so neither a rate nor an amount is parsed or
        ''' checked when reading or writing. A property left as Nothing is omitted from the output,
        ''' and a missing attribute reads back as Nothing.
        ''' </summary>
        Private impuestoField As String

        Private tasaField As String

        Private importeField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As String)
                Me.impuestoField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property tasa() As String
            Get
                Return Me.tasaField
            End Get
            Set(ByVal value As String)
                Me.tasaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As String
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As String)
                Me.importeField = value
            End Set
        End Property


#Region "Serialize/Deserialize"


        ''' <summary>
        ''' Built on first use and then reused by every call in this class, because constructing an
        ''' XmlSerializer is costly. The root element it writes and expects is
        ''' ComprobanteImpuestosTrasladosTraslado in no namespace, so a document with any other root
        ''' fails to deserialize.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTrasladosTraslado))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosTrasladosTraslado object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' declare an instance stream reader
            Dim streamReader As System.IO.StreamReader = Nothing

            ' declare an instance of memory stream
            Dim memoryStream As System.IO.MemoryStream = Nothing

            ' After Serializer.Serialize the stream position sits at the end. The rewind before
            ' reading is what makes ReadToEnd return the document instead of an empty string. Any
            ' serialization exception reaches the caller.
            Try

                ' instantiate new instance of memory stream
                memoryStream = New System.IO.MemoryStream()

                ' serialize the current object (Me) into a memory stream
                Serializer.Serialize(memoryStream, Me)

                ' set the initial position of the current stream to 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' instantiate new instance of stream reader, pass in the memory stream as a parameter
                streamReader = New System.IO.StreamReader(memoryStream)

                ' return a string representation of the XML document
                Return streamReader.ReadToEnd()

            Finally

                ' dispose stream reader
                If (Not streamReader Is Nothing) Then
                    ' Disposing the reader also closes the memory stream. The second Dispose then
                    ' runs on a closed stream, which is allowed and has no effect.
                    streamReader.Dispose()
                End If

                ' dispose memory stream
                If (Not memoryStream Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteImpuestosTrasladosTraslado object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <param name="obj">ComprobanteImpuestosTrasladosTraslado object to be created. Null if error occurs.</param>
        ''' <param name="exception">If an error occurs, will contain the generated XMLException instance.</param>
        ''' <returns>bool</returns>
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteImpuestosTrasladosTraslado, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' Every exception type is caught here, not only XML errors. On failure obj stays
            ' Nothing, so a False result always comes with Nothing in obj and the cause in
            ' exception.
            Try

                ' deserialize xml
                obj = ComprobanteImpuestosTrasladosTraslado.Deserialize(xml)

                ' return value
                Return True

            Catch ex As Exception

                ' xml xception instance, assign to argument
                exception = ex

                ' return value
                Return False

            End Try

        End Function
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteImpuestosTrasladosTraslado) As Boolean

            ' Passing Nothing to the ByRef parameter passes a temporary, so the caught exception
            ' is discarded and the caller learns only True or False.
            Return ComprobanteImpuestosTrasladosTraslado.Deserialize(xml, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteImpuestosTrasladosTraslado object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <returns>ComprobanteImpuestosTrasladosTraslado object or Nothing if an error ocurred</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTrasladosTraslado

            ' declare the result value
            Dim result As ComprobanteImpuestosTrasladosTraslado

            ' declare an instance of string reader
            Dim stringReader As System.IO.StringReader = Nothing

            ' Errors are not caught here. A Nothing xml makes the StringReader constructor throw
            ' ArgumentNullException. Empty or malformed text makes the serializer throw
            ' InvalidOperationException, with the parse error as its inner exception.
            Try

                ' XmlReader.Create with default settings prohibits DTDs, so input carrying a
                ' DOCTYPE declaration is rejected with an exception.
                stringReader = New System.IO.StringReader(xml)

                ' deserialize ComprobanteImpuestosTrasladosTraslado object
                result = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteImpuestosTrasladosTraslado)

            Finally

                ' When parsing throws, control leaves before the Return, so result is returned
                ' only after a successful read.
                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

            ' return result
            Return result

        End Function

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosTrasladosTraslado object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">Exception value or Nothing if no error occurred</param>
        ''' <returns>bool</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                ByRef exception As Exception) As Boolean

            ' Failures from serializing, creating or writing the file are returned as False with
            ' the exception. Nothing is thrown from here.
            exception = Nothing

            Try

                SaveToFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        ''' <summary>
        ''' The object is serialized before the file is opened, so a serialization error leaves an
        ''' existing file untouched. Once CreateText runs, an existing file is truncated and
        ''' overwritten. A missing folder makes CreateText throw.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' declare instance of stream writer
            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                ' serialize object to xml
                Dim xmlString As String = Me.Serialize()

                ' read xml file into the file info class.
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' create the xml file.
                streamWriter = xmlFile.CreateText()
                ' CreateText encodes as UTF-8, and WriteLine adds a line break after the XML, so
                ' the file ends with a newline that the Serialize string does not have.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally

                ' On success the Close above already released the writer and this Dispose does
                ' nothing. It matters only when an exception skipped the Close.
                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub


        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteImpuestosTrasladosTraslado object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteImpuestosTrasladosTraslado object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteImpuestosTrasladosTraslado, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' Every exception is caught. A missing file, denied access and invalid XML all give
            ' False with obj left as Nothing.
            Try

                obj = LoadFromFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteImpuestosTrasladosTraslado) As Boolean

            ' The exception from the three-argument overload is dropped, so a missing file and
            ' invalid XML look the same to the caller.
            Return ComprobanteImpuestosTrasladosTraslado.LoadFromFile(fileName, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteImpuestosTrasladosTraslado object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteImpuestosTrasladosTraslado object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTrasladosTraslado

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            ' FileMode.Open throws FileNotFoundException when the file does not exist. This
            ' constructor shares the file for reading only, so opening fails while another process
            ' holds it open for writing.
            Try

                ' create a new file stream and any stream reader to read the file's content
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' The reader detects the encoding from a byte order mark and otherwise decodes as
                ' UTF-8.
                streamReader = New System.IO.StreamReader(fileStream)

                ' read file's content into a string variable including the xml markup
                Dim xmlFileContent As String = streamReader.ReadToEnd()

                ' close current instance of stream reader
                streamReader.Close()

                ' close current instance of file stream
                fileStream.Close()

                ' deserialize Xml document
                Return Deserialize(xmlFileContent)

            Finally
                ' The whole file is read and both streams are closed before parsing, so the handle
                ' is already released while Deserialize runs. These disposals take effect only
                ' when the read threw.
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not streamReader Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Creates a new instance of the ComprobanteImpuestosTrasladosTraslado object.
        ''' </summary>
        ''' <returns>ComprobanteImpuestosTrasladosTraslado object</returns>
        Public Overridable Function Clone() As ComprobanteImpuestosTrasladosTraslado

            ' Shallow copy. All fields are strings, which cannot be changed in place, so the copy
            ' behaves independently of the original.
            Return CType(Me.MemberwiseClone(), ComprobanteImpuestosTrasladosTraslado)

        End Function


#End Region

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteImpuestosRetencionesRetencion

        ''' <summary>
        ''' One withheld-tax line with impuesto and importe as attributes. Unlike the
        ''' transferred-tax line it has no tasa. Both values are plain strings, so amounts are not
        ''' parsed or validated here.
        ''' </summary>
        Private impuestoField As String

        Private importeField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As String)
                Me.impuestoField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As String
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As String)
                Me.importeField = value
            End Set
        End Property


#Region "Serialize/Deserialize"


        ''' <summary>
        ''' Created once on first access and shared by all calls. It expects a root element named
        ''' ComprobanteImpuestosRetencionesRetencion in no namespace.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencionesRetencion))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosRetencionesRetencion object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' declare an instance stream reader
            Dim streamReader As System.IO.StreamReader = Nothing

            ' declare an instance of memory stream
            Dim memoryStream As System.IO.MemoryStream = Nothing

            ' The memory stream must be rewound before reading. Otherwise ReadToEnd starts at the
            ' end and yields an empty string.
            Try

                ' instantiate new instance of memory stream
                memoryStream = New System.IO.MemoryStream()

                ' serialize the current object (Me) into a memory stream
                Serializer.Serialize(memoryStream, Me)

                ' set the initial position of the current stream to 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' instantiate new instance of stream reader, pass in the memory stream as a parameter
                streamReader = New System.IO.StreamReader(memoryStream)

                ' return a string representation of the XML document
                Return streamReader.ReadToEnd()

            Finally

                ' dispose stream reader
                If (Not streamReader Is Nothing) Then
                    ' Closing the reader closes the memory stream too, so disposing the stream
                    ' afterwards has no effect.
                    streamReader.Dispose()
                End If

                ' dispose memory stream
                If (Not memoryStream Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteImpuestosRetencionesRetencion object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <param name="obj">ComprobanteImpuestosRetencionesRetencion object to be created. Null if error occurs.</param>
        ''' <param name="exception">If an error occurs, will contain the generated XMLException instance.</param>
        ''' <returns>bool</returns>
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteImpuestosRetencionesRetencion, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' Catches all exception types, leaving obj as Nothing and returning False.
            Try

                ' deserialize xml
                obj = ComprobanteImpuestosRetencionesRetencion.Deserialize(xml)

                ' return value
                Return True

            Catch ex As Exception

                ' xml xception instance, assign to argument
                exception = ex

                ' return value
                Return False

            End Try

        End Function
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean

            ' The exception detail is discarded, and only the Boolean reaches the caller.
            Return ComprobanteImpuestosRetencionesRetencion.Deserialize(xml, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteImpuestosRetencionesRetencion object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <returns>ComprobanteImpuestosRetencionesRetencion object or Nothing if an error ocurred</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencionesRetencion

            ' declare the result value
            Dim result As ComprobanteImpuestosRetencionesRetencion

            ' declare an instance of string reader
            Dim stringReader As System.IO.StringReader = Nothing

            ' Errors are thrown rather than returned. Nothing input raises ArgumentNullException.
            ' Text that is empty, malformed or rooted in a different element raises
            ' InvalidOperationException.
            Try

                stringReader = New System.IO.StringReader(xml)

                ' deserialize ComprobanteImpuestosRetencionesRetencion object
                result = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteImpuestosRetencionesRetencion)

            Finally

                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

            ' return result
            Return result

        End Function

        ''' <summary>
        ''' Serializes current ComprobanteImpuestosRetencionesRetencion object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">Exception value or Nothing if no error occurred</param>
        ''' <returns>bool</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                ByRef exception As Exception) As Boolean

            exception = Nothing

            Try

                ' The Sub below can throw at several points, and every one of those failures
                ' becomes False plus the exception.
                SaveToFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        ''' <summary>
        ''' Serializing before opening the target means a serialization error never truncates an
        ''' existing file. A successful open always replaces the previous contents.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' declare instance of stream writer
            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                ' serialize object to xml
                Dim xmlString As String = Me.Serialize()

                ' read xml file into the file info class.
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' create the xml file.
                streamWriter = xmlFile.CreateText()
                ' The file is written as UTF-8 and ends with a line break after the XML.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally

                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub


        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteImpuestosRetencionesRetencion object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteImpuestosRetencionesRetencion object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteImpuestosRetencionesRetencion, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            Try

                ' A missing file, an access error and invalid XML all return False and leave obj
                ' as Nothing.
                obj = LoadFromFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean

            ' Drops the exception, so the caller cannot tell why loading failed.
            Return ComprobanteImpuestosRetencionesRetencion.LoadFromFile(fileName, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteImpuestosRetencionesRetencion object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteImpuestosRetencionesRetencion object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencionesRetencion

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            ' Opening requires the file to exist and allows other readers but no writer at the
            ' same time.
            Try

                ' create a new file stream and any stream reader to read the file's content
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)

                ' read file's content into a string variable including the xml markup
                Dim xmlFileContent As String = streamReader.ReadToEnd()

                ' close current instance of stream reader
                streamReader.Close()

                ' close current instance of file stream
                fileStream.Close()

                ' deserialize Xml document
                Return Deserialize(xmlFileContent)

            Finally
                ' Both streams were already closed after the read, so these calls matter only if
                ' reading threw.
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not streamReader Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Creates a new instance of the ComprobanteImpuestosRetencionesRetencion object.
        ''' </summary>
        ''' <returns>ComprobanteImpuestosRetencionesRetencion object</returns>
        Public Overridable Function Clone() As ComprobanteImpuestosRetencionesRetencion

            ' Shallow copy. Both fields are strings, so reassigning a property on one copy does
            ' not affect the other.
            Return CType(Me.MemberwiseClone(), ComprobanteImpuestosRetencionesRetencion)

        End Function


#End Region

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class ComprobanteCamposExtras

        ''' <summary>
        ''' Extra invoice values, written as child elements in no namespace rather than as
        ''' attributes, in the order the properties are declared. Every value, including the MN
        ''' totals and the amount in words, is stored as text. Nothing is computed or checked here,
        ''' and an element whose property is Nothing is omitted from the output.
        ''' </summary>
        Private cFDField As String

        Private sucursalField As String

        Private tipoMonedaField As String

        Private totalMNField As String

        Private totalImpuestoTrasladosMNField As String

        Private totalImpuestoRetenidoMNField As String

        Private estadoCFDField As String

        ''' <summary>
        ''' Element names match the property names exactly, mixed case included: CFD, Sucursal,
        ''' EstadoCFD, tipoMoneda and addenda. XML names are case-sensitive, so an element with
        ''' other casing is ignored and its property stays Nothing. addenda is plain text, so markup
        ''' assigned to it is escaped when written.
        ''' </summary>
        Private addendaField As String

        Private importeLetraField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property CFD() As String
            Get
                Return Me.cFDField
            End Get
            Set(ByVal value As String)
                Me.cFDField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Sucursal() As String
            Get
                Return Me.sucursalField
            End Get
            Set(ByVal value As String)
                Me.sucursalField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property tipoMoneda() As String
            Get
                Return Me.tipoMonedaField
            End Get
            Set(ByVal value As String)
                Me.tipoMonedaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property totalMN() As String
            Get
                Return Me.totalMNField
            End Get
            Set(ByVal value As String)
                Me.totalMNField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property totalImpuestoTrasladosMN() As String
            Get
                Return Me.totalImpuestoTrasladosMNField
            End Get
            Set(ByVal value As String)
                Me.totalImpuestoTrasladosMNField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property totalImpuestoRetenidoMN() As String
            Get
                Return Me.totalImpuestoRetenidoMNField
            End Get
            Set(ByVal value As String)
                Me.totalImpuestoRetenidoMNField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property EstadoCFD() As String
            Get
                Return Me.estadoCFDField
            End Get
            Set(ByVal value As String)
                Me.estadoCFDField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property addenda() As String
            Get
                Return Me.addendaField
            End Get
            Set(ByVal value As String)
                Me.addendaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property importeLetra() As String
            Get
                Return Me.importeLetraField
            End Get
            Set(ByVal value As String)
                Me.importeLetraField = value
            End Set
        End Property


#Region "Serialize/Deserialize"


        ''' <summary>
        ''' Built on first use and reused afterwards. The root element is ComprobanteCamposExtras in
        ''' no namespace.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteCamposExtras))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteCamposExtras object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' declare an instance stream reader
            Dim streamReader As System.IO.StreamReader = Nothing

            ' declare an instance of memory stream
            Dim memoryStream As System.IO.MemoryStream = Nothing

            ' The rewind after serializing is required. Without it the reader starts at the end of
            ' the stream and returns an empty string.
            Try

                ' instantiate new instance of memory stream
                memoryStream = New System.IO.MemoryStream()

                ' serialize the current object (Me) into a memory stream
                Serializer.Serialize(memoryStream, Me)

                ' set the initial position of the current stream to 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' instantiate new instance of stream reader, pass in the memory stream as a parameter
                streamReader = New System.IO.StreamReader(memoryStream)

                ' return a string representation of the XML document
                Return streamReader.ReadToEnd()

            Finally

                ' dispose stream reader
                If (Not streamReader Is Nothing) Then
                    ' Closing the reader also closes the memory stream, which makes the following
                    ' Dispose a no-op.
                    streamReader.Dispose()
                End If

                ' dispose memory stream
                If (Not memoryStream Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function


        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteCamposExtras object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <param name="obj">ComprobanteCamposExtras object to be created. Null if error occurs.</param>
        ''' <param name="exception">If an error occurs, will contain the generated XMLException instance.</param>
        ''' <returns>bool</returns>
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteCamposExtras, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' All exceptions are caught. False always comes with obj set to Nothing and the cause
            ' in exception.
            Try

                ' deserialize xml
                obj = ComprobanteCamposExtras.Deserialize(xml)

                ' return value
                Return True

            Catch ex As Exception

                ' xml xception instance, assign to argument
                exception = ex

                ' return value
                Return False

            End Try

        End Function
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As ComprobanteCamposExtras) As Boolean

            ' Passing Nothing as the exception argument loses the error detail.
            Return ComprobanteCamposExtras.Deserialize(xml, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes a XML document into an ComprobanteCamposExtras object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <returns>ComprobanteCamposExtras object or Nothing if an error ocurred</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteCamposExtras

            ' declare the result value
            Dim result As ComprobanteCamposExtras

            ' declare an instance of string reader
            Dim stringReader As System.IO.StringReader = Nothing

            ' Nothing input throws ArgumentNullException. Empty or malformed text, or a root other
            ' than ComprobanteCamposExtras, throws InvalidOperationException. None of these are
            ' caught here.
            Try

                stringReader = New System.IO.StringReader(xml)

                ' deserialize ComprobanteCamposExtras object
                result = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteCamposExtras)

            Finally

                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

            ' return result
            Return result

        End Function

        ''' <summary>
        ''' Serializes current ComprobanteCamposExtras object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">Exception value or Nothing if no error occurred</param>
        ''' <returns>bool</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                ByRef exception As Exception) As Boolean

            ' Returns False with the exception instead of throwing.
            exception = Nothing

            Try

                SaveToFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        ''' <summary>
        ''' Serialization runs before CreateText, so a failure there leaves an existing file intact.
        ''' After CreateText the old contents are gone.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' declare instance of stream writer
            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                ' serialize object to xml
                Dim xmlString As String = Me.Serialize()

                ' read xml file into the file info class.
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' create the xml file.
                streamWriter = xmlFile.CreateText()
                ' UTF-8 output with a trailing line break after the document.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally

                ' After the Close above this Dispose does nothing. It only releases the writer
                ' when an exception came first.
                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub


        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteCamposExtras object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteCamposExtras object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteCamposExtras, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' A missing file, denied access or invalid XML all give False and a Nothing obj.
            Try

                obj = LoadFromFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As ComprobanteCamposExtras) As Boolean

            ' The caller receives only the Boolean, without the exception.
            Return ComprobanteCamposExtras.LoadFromFile(fileName, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteCamposExtras object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteCamposExtras object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteCamposExtras

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            ' Throws FileNotFoundException for a missing file. Concurrent readers are allowed, but
            ' a process writing the file blocks the open.
            Try

                ' create a new file stream and any stream reader to read the file's content
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)

                ' read file's content into a string variable including the xml markup
                Dim xmlFileContent As String = streamReader.ReadToEnd()

                ' close current instance of stream reader
                streamReader.Close()

                ' close current instance of file stream
                fileStream.Close()

                ' deserialize Xml document
                Return Deserialize(xmlFileContent)

            Finally
                ' These disposals matter only when an exception interrupted the read, since both
                ' streams are closed before parsing.
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not streamReader Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Creates a new instance of the ComprobanteCamposExtras object.
        ''' </summary>
        ''' <returns>ComprobanteCamposExtras object</returns>
        Public Overridable Function Clone() As ComprobanteCamposExtras

            ' Shallow copy of string fields only, so the two objects can be changed independently.
            Return CType(Me.MemberwiseClone(), ComprobanteCamposExtras)

        End Function


#End Region

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
    Public Class NewDataSet

        ''' <summary>
        ''' Root of a set of invoices. XmlElement on the list property writes each entry as a
        ''' Comprobante element directly under the NewDataSet root in no namespace, with no wrapper
        ''' element around the list.
        ''' </summary>
        Private itemsField As System.Collections.Generic.List(Of Comprobante)

        ''' <remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Comprobante")> _
        Public Property Items() As System.Collections.Generic.List(Of Comprobante)
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As System.Collections.Generic.List(Of Comprobante))
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Items starts as an empty list, so it is not Nothing after construction. An empty set
        ''' serializes as a NewDataSet element with no children. On deserialize, the entries read
        ''' are added to this list. If Items is set to Nothing, no Comprobante elements are written.
        ''' </summary>
        Public Sub New()
            itemsField = New System.Collections.Generic.List(Of Comprobante)()
        End Sub

#Region "Serialize/Deserialize"


        ''' <summary>
        ''' Created once and reused. Building it also prepares the serialization for every
        ''' Comprobante entry.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New XmlSerializer(GetType(NewDataSet))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current NewDataSet object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' declare an instance stream reader
            Dim streamReader As System.IO.StreamReader = Nothing

            ' declare an instance of memory stream
            Dim memoryStream As System.IO.MemoryStream = Nothing

            ' Rewinding the stream after writing is what lets the reader return the whole
            ' document.
            Try

                ' instantiate new instance of memory stream
                memoryStream = New System.IO.MemoryStream()

                ' serialize the current object (Me) into a memory stream
                Serializer.Serialize(memoryStream, Me)

                ' set the initial position of the current stream to 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' instantiate new instance of stream reader, pass in the memory stream as a parameter
                streamReader = New System.IO.StreamReader(memoryStream)

                ' return a string representation of the XML document
                Return streamReader.ReadToEnd()

            Finally

                ' dispose stream reader
                If (Not streamReader Is Nothing) Then
                    ' The reader's Dispose also closes the memory stream, so the next Dispose has
                    ' no effect.
                    streamReader.Dispose()
                End If

                ' dispose memory stream
                If (Not memoryStream Is Nothing) Then
                    memoryStream.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Deserializes a XML document into an NewDataSet object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <param name="obj">NewDataSet object to be created. Null if error occurs.</param>
        ''' <param name="exception">If an error occurs, will contain the generated XMLException instance.</param>
        ''' <returns>bool</returns>
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As NewDataSet, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' Catches every exception type. obj is left as Nothing and the cause is stored in
            ' exception.
            Try

                ' deserialize xml
                obj = NewDataSet.Deserialize(xml)

                ' return value
                Return True

            Catch ex As Exception

                ' xml xception instance, assign to argument
                exception = ex

                ' return value
                Return False

            End Try

        End Function
        Public Shared Function Deserialize(ByVal xml As String, _
                            ByRef obj As NewDataSet) As Boolean

            ' The exception is thrown away here, and only True or False comes back.
            Return NewDataSet.Deserialize(xml, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes a XML document into an NewDataSet object
        ''' </summary>
        ''' <param name="xml">string XML value</param>
        ''' <returns>NewDataSet object or Nothing if an error ocurred</returns>
        Public Shared Function Deserialize(ByVal xml As String) As NewDataSet

            ' declare the result value
            Dim result As NewDataSet

            ' declare an instance of string reader
            Dim stringReader As System.IO.StringReader = Nothing

            ' Failures propagate. Nothing input throws ArgumentNullException. Text that is empty,
            ' malformed or rooted in an element other than NewDataSet throws
            ' InvalidOperationException.
            Try

                stringReader = New System.IO.StringReader(xml)

                ' deserialize NewDataSet object
                result = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), NewDataSet)

            Finally

                If (Not stringReader Is Nothing) Then
                    stringReader.Dispose()
                End If

            End Try

            ' return result
            Return result

        End Function

        ''' <summary>
        ''' Serializes current NewDataSet object into file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">Exception value or Nothing if no error occurred</param>
        ''' <returns>bool</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                ByRef exception As Exception) As Boolean

            ' Turns any failure of the Sub below into False plus the exception.
            exception = Nothing

            Try

                SaveToFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        ''' <summary>
        ''' The set is serialized before the file is opened, so a serialization error leaves any
        ''' existing file as it was. Opening the file truncates it.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)

            ' declare instance of stream writer
            Dim streamWriter As System.IO.StreamWriter = Nothing

            Try

                ' serialize object to xml
                Dim xmlString As String = Me.Serialize()

                ' read xml file into the file info class.
                Dim xmlFile As New System.IO.FileInfo(fileName)

                ' create the xml file.
                streamWriter = xmlFile.CreateText()
                ' Written as UTF-8 with a line break after the XML.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally

                If (Not streamWriter Is Nothing) Then
                    streamWriter.Dispose()
                End If

            End Try

        End Sub


        ''' <summary>
        ''' Deserializes xml markup from file into an NewDataSet object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output NewDataSet object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As NewDataSet, _
                            ByRef exception As Exception) As Boolean

            ' assure exception is set to nothing
            exception = Nothing

            ' assure object is set to nothing
            obj = Nothing

            ' Every failure, including a missing file or invalid XML, returns False with obj as
            ' Nothing.
            Try

                obj = LoadFromFile(fileName)
                Return True

            Catch ex As Exception

                exception = ex
                Return False

            End Try

        End Function
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                            ByRef obj As NewDataSet) As Boolean

            ' Loses the exception detail from the three-argument overload.
            Return NewDataSet.LoadFromFile(fileName, obj, Nothing)

        End Function

        ''' <summary>
        ''' Deserializes xml markup from file into an NewDataSet object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output NewDataSet object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As NewDataSet

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing

            ' The file must already exist. Other processes may read it at the same time, but not
            ' write to it.
            Try

                ' create a new file stream and any stream reader to read the file's content
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)

                ' read file's content into a string variable including the xml markup
                Dim xmlFileContent As String = streamReader.ReadToEnd()

                ' close current instance of stream reader
                streamReader.Close()

                ' close current instance of file stream
                fileStream.Close()

                ' deserialize Xml document
                Return Deserialize(xmlFileContent)

            Finally
                ' Only effective when reading threw, because both streams are closed before
                ' parsing.
                If (Not fileStream Is Nothing) Then
                    fileStream.Dispose()
                End If
                If (Not streamReader Is Nothing) Then
                    streamReader.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Creates a new instance of the NewDataSet object.
        ''' </summary>
        ''' <returns>NewDataSet object</returns>
        Public Overridable Function Clone() As NewDataSet

            ' Shallow copy. The clone's Items is the same List instance, so adding or removing
            ' invoices through either object changes both. Assigning a new list to one object's
            ' Items does not affect the other.
            Return CType(Me.MemberwiseClone(), NewDataSet)

        End Function


#End Region

    End Class

End Namespace
