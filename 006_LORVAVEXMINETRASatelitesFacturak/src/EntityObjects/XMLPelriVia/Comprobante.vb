' Maps a Comprobante XML document onto objects for XmlSerializer. Comprobante is the root element:
' its child lists become nested elements and its string properties become attributes.
' ComprobanteEmisor sits one level down and carries its own address lists, and
' ComprobanteEmisorDomicilioFiscal is a leaf of attributes only. Each of the three classes repeats
' the same toolkit: Serialize builds an XML string in memory, and Deserialize parses one back.
' SaveToFile and LoadFromFile move those strings through a file, and Clone makes a shallow copy.
' The Boolean overloads wrap the throwing ones, turning any exception into False plus an out
' exception.
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.XMLPelriVia
Namespace EntityObjects.XMLPelriVia
    ''' <summary>
    ''' XmlRoot with an empty Namespace means Deserialize accepts only a root element named
    ''' Comprobante in no namespace; any other root makes XmlSerializer throw
    ''' InvalidOperationException. AnonymousType keeps the class from appearing as a named schema
    ''' type, and DebuggerStepThrough makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class Comprobante

        ''' <summary>
        ''' This list and the four below hold child elements of Comprobante. On reading, each
        ''' matching element becomes one list entry, in document order.
        ''' </summary>
        Private emisorField As List(Of ComprobanteEmisor)

        Private receptorField As List(Of ComprobanteReceptor)

        Private conceptosField As List(Of ComprobanteConceptosConcepto)

        Private impuestosField As List(Of ComprobanteImpuestos)

        Private camposExtrasField As List(Of ComprobanteCamposExtras)

        ''' <summary>
        ''' Every scalar value below is a plain string bound to an attribute, so no format is
        ''' checked. A subTotal of "100.50" or "abc" is stored and written back exactly as read. A
        ''' missing attribute leaves Nothing, and a Nothing value is left out of the output.
        ''' </summary>
        Private versionField As String

        Private serieField As String

        Private folioField As String

        Private fechaField As String

        Private selloField As String

        Private noAprobacionField As String

        Private anoAprobacionField As String

        Private formaDePagoField As String

        Private noCertificadoField As String

        Private certificadoField As String

        Private subTotalField As String

        Private totalField As String

        Private metodoDePagoField As String

        Private tipoDeComprobanteField As String

        ''' <summary>
        ''' All collections are created up front so callers can Add without null checks.
        ''' XmlSerializer also runs this constructor when reading, so a document with no Impuestos
        ''' elements still yields an empty list rather than Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.camposExtrasField = New List(Of ComprobanteCamposExtras)()
            Me.impuestosField = New List(Of ComprobanteImpuestos)()
            Me.conceptosField = New List(Of ComprobanteConceptosConcepto)()
            Me.receptorField = New List(Of ComprobanteReceptor)()
            Me.emisorField = New List(Of ComprobanteEmisor)()
        End Sub

        ''' <summary>
        ''' XmlElement on a List writes each entry as its own Emisor element directly under the
        ''' root, with no wrapper. Two entries give two sibling Emisor elements, and an empty list
        ''' writes none.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Emisor", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Emisor As List(Of ComprobanteEmisor)
            Get
                Return Me.emisorField
            End Get
            Set
                Me.emisorField = Value
            End Set
        End Property

        ''' <summary>
        ''' Same flat mapping as Emisor: one sibling Receptor element per entry. How many there are
        ''' is not checked here, so zero or many are accepted.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Receptor", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Receptor As List(Of ComprobanteReceptor)
            Get
                Return Me.receptorField
            End Get
            Set
                Me.receptorField = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the flat lists, XmlArray adds a wrapper: the list serializes as a Conceptos
        ''' element containing one Concepto element per entry. An empty list still writes an empty
        ''' Conceptos element, while a list set to Nothing writes none.
        ''' </summary>
        <Xml.Serialization.XmlArrayAttribute(Form:=Xml.Schema.XmlSchemaForm.Unqualified),
         Xml.Serialization.XmlArrayItemAttribute("Concepto", GetType(ComprobanteConceptosConcepto), Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property Conceptos As List(Of ComprobanteConceptosConcepto)
            Get
                Return Me.conceptosField
            End Get
            Set
                Me.conceptosField = Value
            End Set
        End Property

        ''' <summary>
        ''' Flat like Emisor: each ComprobanteImpuestos entry becomes a separate Impuestos element
        ''' under the root, in list order.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Impuestos", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property Impuestos As List(Of ComprobanteImpuestos)
            Get
                Return Me.impuestosField
            End Get
            Set
                Me.impuestosField = Value
            End Set
        End Property

        ''' <summary>
        ''' Flat mapping again: each entry is its own CamposExtras element. Replacing the list
        ''' through the setter swaps the whole collection the serializer will write.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("CamposExtras", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property CamposExtras As List(Of ComprobanteCamposExtras)
            Get
                Return Me.camposExtrasField
            End Get
            Set
                Me.camposExtrasField = Value
            End Set
        End Property

        ''' <summary>
        ''' No name is given to XmlAttribute, so the attribute name is the property name exactly as
        ''' spelled, here lowercase version. Renaming any of these properties changes the attribute
        ''' it reads and writes.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property version As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property serie As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property folio As String
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as the raw attribute text. No date parsing happens here, so whatever format the
        ''' document uses is returned unchanged by Serialize.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property fecha As String
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property sello As String
            Get
                Return Me.selloField
            End Get
            Set
                Me.selloField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property noAprobacion As String
            Get
                Return Me.noAprobacionField
            End Get
            Set
                Me.noAprobacionField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property anoAprobacion As String
            Get
                Return Me.anoAprobacionField
            End Get
            Set
                Me.anoAprobacionField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property formaDePago As String
            Get
                Return Me.formaDePagoField
            End Get
            Set
                Me.formaDePagoField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property noCertificado As String
            Get
                Return Me.noCertificadoField
            End Get
            Set
                Me.noCertificadoField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property certificado As String
            Get
                Return Me.certificadoField
            End Get
            Set
                Me.certificadoField = Value
            End Set
        End Property

        ''' <summary>
        ''' Stays text, so numeric precision and decimal separators round-trip untouched. Nothing
        ''' here compares it with the concept amounts.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property subTotal As String
            Get
                Return Me.subTotalField
            End Get
            Set
                Me.subTotalField = Value
            End Set
        End Property

        ''' <summary>
        ''' Written as Total with a capital T, following the property name. An input attribute
        ''' spelled total is not matched and leaves this Nothing.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property Total As String
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property metodoDePago As String
            Get
                Return Me.metodoDePagoField
            End Get
            Set
                Me.metodoDePagoField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property tipoDeComprobante As String
            Get
                Return Me.tipoDeComprobanteField
            End Get
            Set
                Me.tipoDeComprobanteField = Value
            End Set
        End Property

#Region " Serializar a xml "

        ''' <summary>
        '''   Serializes current Comprobante object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            ' The whole document is built in a MemoryStream before any text is returned, so a
            ' serialization failure throws out of this method with no partial result.
            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Dim xmlDocument As String

            Try
                memoryStream = New System.IO.MemoryStream()

                ' Generate the xml
                Serializer.Serialize(memoryStream, Me)

                ' Stea position a 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' Reading starts at zero only because of the Seek above; the serializer leaves the
                ' position at the end, where ReadToEnd would return an empty string. The reader
                ' picks the encoding from a byte order mark if present, otherwise UTF-8.
                streamReader = New System.IO.StreamReader(memoryStream)

                ' The text includes the XML declaration and the xsi and xsd namespace declarations
                ' that XmlSerializer adds when no namespaces are supplied.
                xmlDocument = streamReader.ReadToEnd()

            Finally
                ' Both disposals are null-checked because an exception can leave either variable
                ' unassigned. Disposing the reader also closes the MemoryStream, so the second
                ' Dispose only repeats it.
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            ' xmlDocument is assigned only inside Try. Reaching this Return therefore means
            ' ReadToEnd completed, since any earlier exception leaves through the Finally.
            Return xmlDocument

        End Function
#End Region

#Region " Deserializar "

        ''' <summary>
        '''   Deserializes a Comprobante object from an XML string
        ''' </summary>
        ''' <returns>Comprobante object</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As Comprobante, ByRef exception As System.Exception) As Boolean

            ' Both outputs are reset first. A failed call thus always leaves obj as Nothing, and a
            ' successful one leaves exception as Nothing, whatever the caller passed in.
            exception = Nothing
            obj = Nothing

            Try
                obj = Comprobante.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes a Comprobante object from an XML string
        ''' </summary>
        ''' <returns>Comprobante object</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As Comprobante) As Boolean
            ' For callers that only need success or failure; the exception detail is captured in a
            ' local and then dropped.
            Dim ex As System.Exception = Nothing
            Return Comprobante.Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes a Comprobante object from an XML string
        ''' </summary>
        ''' <returns>Comprobante object</returns>
        Public Shared Function Deserialize(xml As String) As Comprobante

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                ' StringReader throws ArgumentNullException for a Nothing string. That propagates
                ' to the caller and is caught only by the Boolean overloads.
                stringReader = New System.IO.StringReader(xml)
                ' The input is already characters, so any encoding named in the XML declaration
                ' does not change how the text is decoded.
                Dim reader As XmlReader = XmlReader.Create(stringReader)

                ' XmlSerializer wraps parse errors and an unexpected root element in
                ' InvalidOperationException. CType then narrows the Object result to Comprobante.
                Return CType(Serializer.Deserialize(reader), Comprobante)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try

        End Function

#End Region

#Region " Salvar en archivo "

        ''' <summary>
        '''   Serializes current Comprobante object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean

            ' Cleared before trying, so a True result never carries an exception left over from an
            ' earlier call with the same variable.
            exception = Nothing

            Try
                ' Resolves to the one-argument Sub overload, which throws on failure. This wrapper
                ' turns that into a False return.
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Serializes current Comprobante object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' Serialization runs before the file is opened. A serialization failure therefore
                ' leaves any existing file at fileName untouched.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' CreateText creates the file or overwrites an existing one and returns a UTF-8
                ' writer. A missing directory or denied access throws here.
                streamWriter = xmlFile.CreateText()
                ' WriteLine adds a line terminator after the XML, so the file holds the Serialize
                ' string plus one trailing newline.
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                ' Close has already flushed on success. This Dispose matters when WriteLine
                ' throws, so the file handle is released on failure too.
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As Comprobante, ByRef exception As Exception) As Boolean

            ' Same reset pattern as the Deserialize wrapper: obj is Nothing whenever False is
            ' returned.
            exception = Nothing
            obj = Nothing

            Try
                ' A missing file, unreadable file or invalid document all end up in the Catch
                ' below rather than reaching the caller.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As Comprobante) As Boolean
            ' Discards the exception detail; only the Boolean result and obj reach the caller.
            Dim ex As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes xml markup from file into an Comprobante object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output Comprobante object</returns>
        Public Shared Function LoadFromFile(fileName As String) As Comprobante

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist, so a missing path throws
                ' FileNotFoundException. FileAccess.Read lets read-only files be opened.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, _
                   System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                ' The whole file is read into memory and then parsed through the string overload
                ' of Deserialize. File input and string input share one parsing path and one set
                ' of exceptions.
                Dim xmlobj As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                Return Comprobante.Deserialize(xmlobj)

            Finally
                ' Both streams were closed on success, so these calls only repeat that. They
                ' matter when ReadToEnd or the constructor throws, and they still release the file
                ' handle then.
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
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
                ' Built on first use and kept in sSerializer, because constructing an
                ' XmlSerializer is costly. Every Serialize and Deserialize call of this class then
                ' reuses the same instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Shared per class: each class here declares its own field, so their serializers are
        ''' cached separately and each is bound only to its own type.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
#End Region

#Region " Metodos "

        ''' <summary>
        ''' The copy shares the same five List instances with the original, so adding or removing
        ''' entries through either object shows in both. String properties can be replaced on the
        ''' copy without touching the original.
        ''' </summary>
        Public Overridable Function Clone() As Comprobante
            Return DirectCast(Me.MemberwiseClone(), Comprobante)
        End Function

#End Region
    End Class

    ''' <summary>
    ''' Used as the item type of Comprobante.Emisor. It has no XmlRoot, so when serialized on its
    ''' own, the root element name comes from serializer defaults, not from the Emisor name the
    ''' parent uses. Its Deserialize expects that default root too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class ComprobanteEmisor

        ''' <summary>
        ''' Both lists become repeated child elements inside each Emisor element; rfc and nombre
        ''' below become attributes on it.
        ''' </summary>
        Private domicilioFiscalField As List(Of ComprobanteEmisorDomicilioFiscal)

        Private expedidoEnField As List(Of ComprobanteEmisorExpedidoEn)

        Private rfcField As String

        Private nombreField As String

        ''' <summary>
        ''' Creates both lists so they are never Nothing on a new or deserialized instance. An
        ''' Emisor element with no DomicilioFiscal children yields an empty list.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.expedidoEnField = New List(Of ComprobanteEmisorExpedidoEn)()
            Me.domicilioFiscalField = New List(Of ComprobanteEmisorDomicilioFiscal)()
        End Sub

        ''' <summary>
        ''' Flat mapping: each entry is its own DomicilioFiscal element inside Emisor, with no
        ''' wrapper, so several addresses are accepted.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("DomicilioFiscal", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property DomicilioFiscal As List(Of ComprobanteEmisorDomicilioFiscal)
            Get
                Return Me.domicilioFiscalField
            End Get
            Set
                Me.domicilioFiscalField = Value
            End Set
        End Property

        ''' <summary>
        ''' Same flat mapping as DomicilioFiscal: one ExpedidoEn element per list entry, in list
        ''' order.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("ExpedidoEn", Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ExpedidoEn As List(Of ComprobanteEmisorExpedidoEn)
            Get
                Return Me.expedidoEnField
            End Get
            Set
                Me.expedidoEnField = Value
            End Set
        End Property

        ''' <summary>
        ''' Attribute named exactly rfc, lowercase like the property; the value is kept as given,
        ''' with no length or character check.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property rfc As String
            Get
                Return Me.rfcField
            End Get
            Set
                Me.rfcField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property nombre As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = Value
            End Set
        End Property

#Region " Serializar a xml "

        ''' <summary>
        '''   Serializes current ComprobanteEmisor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Dim xmlDocument As String

            Try
                ' Same in-memory round trip as Comprobante.Serialize, but it uses this class's
                ' serializer. The output is a standalone document for one emisor, not the Emisor
                ' element as it appears inside a Comprobante.
                memoryStream = New System.IO.MemoryStream()

                ' Generate the xml
                Serializer.Serialize(memoryStream, Me)

                ' Stea position a 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' Valid only because the stream was rewound to the start; reading from the end
                ' would give an empty document.
                streamReader = New System.IO.StreamReader(memoryStream)

                xmlDocument = streamReader.ReadToEnd()

            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xmlDocument

        End Function
#End Region

#Region " Deserializar "

        ''' <summary>
        '''   Deserializes a ComprobanteEmisor object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisor object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteEmisor, ByRef exception As System.Exception) As Boolean

            ' Resets both outputs so a False return always comes with obj set to Nothing.
            exception = Nothing
            obj = Nothing

            Try
                obj = ComprobanteEmisor.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteEmisor object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisor object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim ex As System.Exception = Nothing
            Return ComprobanteEmisor.Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteEmisor object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisor object</returns>
        Public Overloads Shared Function Deserialize(xml As String) As ComprobanteEmisor

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                ' A Nothing string fails here with ArgumentNullException before any parsing
                ' starts.
                stringReader = New System.IO.StringReader(xml)
                Dim reader As XmlReader = XmlReader.Create(stringReader)

                ' A full Comprobante document fails here because its root does not match what this
                ' serializer expects. Only a standalone ComprobanteEmisor document parses.
                Return CType(Serializer.Deserialize(reader), ComprobanteEmisor)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try

        End Function

#End Region

#Region " Salvar en archivo "

        ''' <summary>
        '''   Serializes current ComprobanteEmisor object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean

            ' The exception output is reset first, so on True the caller sees Nothing there.
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Serializes current ComprobanteEmisor object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' Built before the file is touched, so a failure here keeps the previous file
                ' contents intact.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' Overwrites any existing file at this path in full; nothing is appended.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteEmisor, ByRef exception As Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' Exceptions from opening, reading or parsing the file all become a False result
                ' here.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteEmisor) As Boolean
            Dim ex As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes xml markup from file into an ComprobanteEmisor object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteEmisor object</returns>
        Public Shared Function LoadFromFile(fileName As String) As ComprobanteEmisor

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' A missing file throws FileNotFoundException; opening with FileAccess.Read does
                ' not need write permission.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, _
                   System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlobj As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                ' The file text goes through the same string parser as Deserialize, so the same
                ' root-element rule applies to files.
                Return ComprobanteEmisor.Deserialize(xmlobj)

            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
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
                ' Lazily created and cached for this class alone; Comprobante's serializer is not
                ' reused for standalone emisor documents.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisor))
                End If
                Return sSerializer
            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
#End Region

#Region " Metodos "

        ''' <summary>
        ''' Shallow: the clone shares the DomicilioFiscal and ExpedidoEn lists with the original, so
        ''' editing those collections through either object affects both.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisor
            Return DirectCast(Me.MemberwiseClone(), ComprobanteEmisor)
        End Function

#End Region
    End Class

    ''' <summary>
    ''' Leaf type holding only string attributes, with no child elements and no explicit
    ''' constructor. Every value is Nothing until it is set or read from the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class ComprobanteEmisorDomicilioFiscal

        ''' <summary>
        ''' Each field below becomes an attribute on the DomicilioFiscal element, named after its
        ''' property. Unset values are left out of the output.
        ''' </summary>
        Private calleField As String

        Private municipioField As String

        Private estadoField As String

        Private paisField As String

        ''' <summary>
        ''' Held as text, so a value such as 01000 keeps its leading zero through a round trip.
        ''' </summary>
        Private codigoPostalField As String

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property calle As String
            Get
                Return Me.calleField
            End Get
            Set
                Me.calleField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property municipio As String
            Get
                Return Me.municipioField
            End Get
            Set
                Me.municipioField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property estado As String
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property pais As String
            Get
                Return Me.paisField
            End Get
            Set
                Me.paisField = Value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property codigoPostal As String
            Get
                Return Me.codigoPostalField
            End Get
            Set
                Me.codigoPostalField = Value
            End Set
        End Property

#Region " Serializar a xml "

        ''' <summary>
        '''   Serializes current ComprobanteEmisorDomicilioFiscal object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String

            Dim streamReader As System.IO.StreamReader = Nothing
            Dim memoryStream As System.IO.MemoryStream = Nothing
            Dim xmlDocument As String

            Try
                ' This class's serializer writes only the address attributes, so the result is a
                ' small standalone document rather than part of an Emisor.
                memoryStream = New System.IO.MemoryStream()

                ' Generate the xml
                Serializer.Serialize(memoryStream, Me)

                ' Stea position a 0
                memoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                ' Reads from the start of the stream; the rewind just above is what makes the text
                ' available.
                streamReader = New System.IO.StreamReader(memoryStream)

                xmlDocument = streamReader.ReadToEnd()

            Finally
                If (Not (streamReader) Is Nothing) Then
                    streamReader.Dispose()
                End If

                If (Not (memoryStream) Is Nothing) Then
                    memoryStream.Dispose()
                End If
            End Try

            Return xmlDocument

        End Function
#End Region

#Region " Deserializar "

        ''' <summary>
        '''   Deserializes a ComprobanteEmisorDomicilioFiscal object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisorDomicilioFiscal object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteEmisorDomicilioFiscal, ByRef exception As System.Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' Any exception from the string overload is caught below, and obj stays Nothing.
                obj = ComprobanteEmisorDomicilioFiscal.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteEmisorDomicilioFiscal object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisorDomicilioFiscal object</returns>
        Public Overloads Shared Function Deserialize(xml As String, ByRef obj As ComprobanteEmisorDomicilioFiscal) As Boolean
            Dim ex As System.Exception = Nothing
            Return ComprobanteEmisorDomicilioFiscal.Deserialize(xml, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes a ComprobanteEmisorDomicilioFiscal object from an XML string
        ''' </summary>
        ''' <returns>ComprobanteEmisorDomicilioFiscal object</returns>
        Public Overloads Shared Function Deserialize(xml As String) As ComprobanteEmisorDomicilioFiscal

            Dim stringReader As System.IO.StringReader = Nothing

            Try
                ' ArgumentNullException for a Nothing string is raised here, before the serializer
                ' is involved.
                stringReader = New System.IO.StringReader(xml)
                Dim reader As XmlReader = XmlReader.Create(stringReader)

                ' The root element must be the one this serializer expects for this type. A
                ' DomicilioFiscal element cut from a larger document does not match it.
                Return CType(Serializer.Deserialize(reader), ComprobanteEmisorDomicilioFiscal)
            Finally
                If (Not (stringReader) Is Nothing) Then
                    stringReader.Dispose()
                End If
            End Try

        End Function

#End Region

#Region " Salvar en archivo "

        ''' <summary>
        '''   Serializes current ComprobanteEmisorDomicilioFiscal object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean

            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Serializes current ComprobanteEmisorDomicilioFiscal object into an file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        Public Overridable Sub SaveToFile(fileName As String)

            Dim streamWriter As System.IO.StreamWriter = Nothing
            Try
                ' Produced before the file is created, so failure leaves an existing file
                ' unchanged.
                Dim xmlString As String = Serialize()
                Dim xmlFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)

                ' Replaces the whole file, or creates it, with the serialized text.
                streamWriter = xmlFile.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()

            Finally
                If (Not (streamWriter) Is Nothing) Then
                    streamWriter.Dispose()
                End If
            End Try

        End Sub

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteEmisorDomicilioFiscal, ByRef exception As Exception) As Boolean

            exception = Nothing
            obj = Nothing

            Try
                ' Failures from FileStream, StreamReader or parsing all surface as False plus the
                ' caught exception.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        '''   Deserializes workflow from file
        ''' </summary>
        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteEmisorDomicilioFiscal) As Boolean
            Dim ex As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, ex)
        End Function

        ''' <summary>
        '''   Deserializes xml markup from file into an ComprobanteEmisorDomicilioFiscal object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <returns>Output ComprobanteEmisorDomicilioFiscal object</returns>
        Public Shared Function LoadFromFile(fileName As String) As ComprobanteEmisorDomicilioFiscal

            Dim fileStream As System.IO.FileStream = Nothing
            Dim streamReader As System.IO.StreamReader = Nothing
            Try
                ' Opens an existing file read-only; a missing path throws before anything is read.
                fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, _
                   System.IO.FileAccess.Read)
                streamReader = New System.IO.StreamReader(fileStream)
                Dim xmlobj As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()

                ' Parses through the string overload, which applies the same root-element check.
                Return ComprobanteEmisorDomicilioFiscal.Deserialize(xmlobj)

            Finally
                If (Not (fileStream) Is Nothing) Then
                    fileStream.Dispose()
                End If

                If (Not (streamReader) Is Nothing) Then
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
                ' First call builds the serializer for this type, and later calls reuse the cached
                ' instance.
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisorDomicilioFiscal))
                End If
                Return sSerializer
            End Get
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
#End Region

#Region " Metodos "

        ''' <summary>
        ''' Every member is an immutable string, so this shallow copy behaves as an independent
        ''' copy: changing a property on the clone never affects the original.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteEmisorDomicilioFiscal
            Return DirectCast(Me.MemberwiseClone(), ComprobanteEmisorDomicilioFiscal)
        End Function

#End Region
    End Class


End Namespace
