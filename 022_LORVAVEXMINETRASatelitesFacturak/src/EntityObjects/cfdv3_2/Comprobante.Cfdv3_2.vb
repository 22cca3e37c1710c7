Imports System.Collections.Generic
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2

    ''' <summary>
    ''' Tipo definido para expresar domicilios o direcciones.
    ''' </summary>
    <Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class t_Ubicacion

        ''' <summary>
        ''' Each property maps to an XML attribute of the same name. A value left as Nothing is
        ''' omitted from the output, while an empty string is written as an empty attribute. No
        ''' property is checked here for length or format.
        ''' </summary>
        Private calleField As String

        Private noExteriorField As String

        Private noInteriorField As String

        Private coloniaField As String

        Private localidadField As String

        Private referenciaField As String

        Private municipioField As String

        Private estadoField As String

        Private paisField As String

        Private codigoPostalField As String

        ''' <summary>
        ''' Avenida, calle o camino del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property calle() As String
            Get
                Return Me.calleField
            End Get
            Set(ByVal value As String)
                Me.calleField = value
            End Set
        End Property

        ''' <summary>
        ''' Número exterior del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noExterior() As String
            Get
                Return Me.noExteriorField
            End Get
            Set(ByVal value As String)
                Me.noExteriorField = value
            End Set
        End Property

        ''' <summary>
        ''' Número interior del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noInterior() As String
            Get
                Return Me.noInteriorField
            End Get
            Set(ByVal value As String)
                Me.noInteriorField = value
            End Set
        End Property

        ''' <summary>
        ''' Colonia del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property colonia() As String
            Get
                Return Me.coloniaField
            End Get
            Set(ByVal value As String)
                Me.coloniaField = value
            End Set
        End Property

        ''' <summary>
        ''' Ciudad o población del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property localidad() As String
            Get
                Return Me.localidadField
            End Get
            Set(ByVal value As String)
                Me.localidadField = value
            End Set
        End Property

        ''' <summary>
        ''' Referencia adicional de ubicación.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set(ByVal value As String)
                Me.referenciaField = value
            End Set
        End Property

        ''' <summary>
        ''' Municipio o delegación del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property municipio() As String
            Get
                Return Me.municipioField
            End Get
            Set(ByVal value As String)
                Me.municipioField = value
            End Set
        End Property

        ''' <summary>
        ''' Estado o entidad federativa del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property estado() As String
            Get
                Return Me.estadoField
            End Get
            Set(ByVal value As String)
                Me.estadoField = value
            End Set
        End Property

        ''' <summary>
        ''' País del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pais() As String
            Get
                Return Me.paisField
            End Get
            Set(ByVal value As String)
                Me.paisField = value
            End Set
        End Property

        ''' <summary>
        ''' Código postal del domicilio.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property codigoPostal() As String
            Get
                Return Me.codigoPostalField
            End Get
            Set(ByVal value As String)
                Me.codigoPostalField = value
            End Set
        End Property

#Region " Código para serializar y deserializar "

        ''' <summary>
        ''' Shared, so there is one serializer per class rather than one per instance.
        ''' </summary>
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                ' Building an XmlSerializer is costly, so one is built on first use. It is kept in
                ' a Shared field and reused by every instance and call of this class for the life
                ' of the process.
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(t_Ubicacion))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current t_Ubicacion object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ' Create a stream to serialize the object to.
                ms = New System.IO.MemoryStream
                ' Serializes the object
                Serializer.Serialize(ms, Me)
                ' Reset the stream and read it into a StreamReader
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' Disposing this reader also closes the memory stream, so the later ms.Dispose is
                ' a second call with no further effect.
                sr = New System.IO.StreamReader(ms)
                ' The text is a whole document, XML declaration included, which Deserialize reads
                ' back.
                Return sr.ReadToEnd()
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Deserializes t_Ubicacion object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">t_Ubicacion object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first. On failure obj is Nothing rather than whatever the
            ' caller passed in, and on success exception is Nothing.
            exception = Nothing
            obj = Nothing
            Try
                ' Every failure, including a null string and malformed or empty XML, is caught
                ' below and reported through the return value instead of being thrown.
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Deserializes t_Ubicacion object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">t_Ubicacion object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Deserializes t_Ubicacion object from an XML string
        ''' </summary>
        ''' <param name="xml">XML document string value</param>
        ''' <returns>t_Ubicacion object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As t_Ubicacion
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A null xml throws ArgumentNullException here. XML that is empty, malformed, or
                ' whose root element does not match this class makes the serializer throw
                ' InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                ' Attributes absent from the XML leave their properties as Nothing. Attributes
                ' this class does not declare are ignored.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), t_Ubicacion)
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Saves current t_Ubicacion object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path where object xml will be stored</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            ' exception is set to Nothing up front, so it is Nothing whenever True is returned.
            exception = Nothing
            Try
                ' SaveToFile(fileName) is Overridable, so an override of it also changes what this
                ' wrapper does.
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try

                ' Serializing before the file is opened means a serialization failure leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()

                ' Create a new file stream to write the serialized object to a file
                Dim sfile As New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one and writes UTF-8. A
                ' missing directory throws DirectoryNotFoundException.
                sw = sfile.CreateText()
                ' WriteLine adds a line break after the document, and the trailing whitespace is
                ' accepted when the file is read back.
                sw.WriteLine(xmlString)
                ' Close flushes the buffered text on the normal path. The Dispose below matters
                ' only when an exception skips this line.
                sw.Close()
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Loads t_Ubicacion object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">t_Ubicacion object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so a failed load leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                ' A missing file, a read error and bad XML all end here as False, with the
                ' exception kept.
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads t_Ubicacion object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">t_Ubicacion object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Loads t_Ubicacion object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <returns>t_Ubicacion object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As t_Ubicacion
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist. The
                ' file is opened read-only and shared only with other readers while it is read.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' The reader detects the encoding from a byte-order mark and falls back to UTF-8,
                ' which matches what SaveToFile writes.
                sr = New System.IO.StreamReader(fs)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so a slow or failing Deserialize does not
                ' keep it open.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)
            Finally
                ' These calls do real work only when opening or reading throws. Dispose on a
                ' stream that is already closed has no further effect.
                If Not fs Is Nothing Then
                    fs.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
#End Region
    End Class

    ''' <summary>
    ''' Nodo para expresar el régimen fiscal del emisor.
    ''' </summary>
    <Serializable(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteEmisorRegimenFiscal

        ''' <summary>
        ''' The attribute takes the property name as written, so it is Regimen with a capital R.
        ''' Nothing omits it.
        ''' </summary>
        Private regimenField As String

        ''' <summary>
        ''' Régimen en el que tributa el emisor.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property Regimen() As String
            Get
                Return Me.regimenField
            End Get
            Set(ByVal value As String)
                Me.regimenField = value
            End Set
        End Property

#Region " Código para serializar y deserializar "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' Each class keeps its own serializer because an XmlSerializer is built for
                    ' exactly one root type.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteEmisorRegimenFiscal))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteEmisorRegimenFiscal object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ' Create a stream to serialize the object to.
                ms = New System.IO.MemoryStream
                ' Serializes the object
                Serializer.Serialize(ms, Me)
                ' Reset the stream and read it into a StreamReader
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' The stream was rewound above; without that, ReadToEnd would return an empty
                ' string.
                sr = New System.IO.StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteEmisorRegimenFiscal object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteEmisorRegimenFiscal object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so a failure leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteEmisorRegimenFiscal object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteEmisorRegimenFiscal object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Deserializes ComprobanteEmisorRegimenFiscal object from an XML string
        ''' </summary>
        ''' <param name="xml">XML document string value</param>
        ''' <returns>ComprobanteEmisorRegimenFiscal object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteEmisorRegimenFiscal
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A null xml throws ArgumentNullException here. A root element that does not match
                ' this class makes the serializer throw InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteEmisorRegimenFiscal)
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Saves current ComprobanteEmisorRegimenFiscal object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path where object xml will be stored</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try

                ' Serializing before the file is opened means a serialization failure leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()

                ' Create a new file stream to write the serialized object to a file
                Dim sfile As New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one and writes UTF-8.
                sw = sfile.CreateText()
                sw.WriteLine(xmlString)
                sw.Close()
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Loads ComprobanteEmisorRegimenFiscal object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteEmisorRegimenFiscal object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorRegimenFiscal, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads ComprobanteEmisorRegimenFiscal object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteEmisorRegimenFiscal object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteEmisorRegimenFiscal) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Loads ComprobanteEmisorRegimenFiscal object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <returns>ComprobanteEmisorRegimenFiscal object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteEmisorRegimenFiscal
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so a failing Deserialize does not keep it
                ' open.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)
            Finally
                If Not fs Is Nothing Then
                    fs.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
#End Region
    End Class

    ''' <summary>
    ''' Nodo para precisar la información del contribuyente receptor del comprobante.
    ''' </summary>
    <Serializable(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteReceptor

        ''' <summary>
        ''' Domicilio has no XmlAttribute marker, so it is written as a child element named
        ''' Domicilio, while rfc and nombre are written as attributes.
        ''' </summary>
        Private domicilioField As t_Ubicacion

        Private rfcField As String

        Private nombreField As String

        Public Sub New()
            ' Domicilio starts as an empty address rather than Nothing, so callers can set its
            ' fields without creating it first. A non-null child is always written, so Serialize
            ' emits an empty Domicilio element even when no address field is set. Assign Nothing
            ' to leave the element out. When reading, the serializer calls this constructor first,
            ' so Domicilio is an empty address whenever the XML has no Domicilio element.
            Me.domicilioField = New t_Ubicacion
        End Sub

        ''' <summary>
        ''' Nodo opcional para precisar el domicilio fiscal del receptor del comprobante.
        ''' </summary>
        Public Property Domicilio() As t_Ubicacion
            Get
                Return Me.domicilioField
            End Get
            Set(ByVal value As t_Ubicacion)
                Me.domicilioField = value
            End Set
        End Property

        ''' <summary>
        ''' Registro Federal de Contribuyentes del receptor del comprobante.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rfc() As String
            Get
                Return Me.rfcField
            End Get
            Set(ByVal value As String)
                Me.rfcField = value
            End Set
        End Property

        ''' <summary>
        ''' Nombre completo, denominación o razón social del contribuyente receptor del comprobante.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set(ByVal value As String)
                Me.nombreField = value
            End Set
        End Property

#Region " Código para serializar y deserializar "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' This serializer also handles the nested t_Ubicacion. It is separate from the
                    ' one t_Ubicacion keeps for itself.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteReceptor))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteReceptor object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ' Create a stream to serialize the object to.
                ms = New System.IO.MemoryStream
                ' Serializes the object
                Serializer.Serialize(ms, Me)
                ' Reset the stream and read it into a StreamReader
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' The stream was rewound above; without that, ReadToEnd would return an empty
                ' string.
                sr = New System.IO.StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteReceptor object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteReceptor object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so a failure leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteReceptor object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteReceptor object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Deserializes ComprobanteReceptor object from an XML string
        ''' </summary>
        ''' <param name="xml">XML document string value</param>
        ''' <returns>ComprobanteReceptor object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A null xml throws ArgumentNullException here. A root element that does not match
                ' this class makes the serializer throw InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteReceptor)
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Saves current ComprobanteReceptor object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path where object xml will be stored</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try

                ' Serializing before the file is opened means a serialization failure leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()

                ' Create a new file stream to write the serialized object to a file
                Dim sfile As New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one and writes UTF-8.
                sw = sfile.CreateText()
                sw.WriteLine(xmlString)
                sw.Close()
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Loads ComprobanteReceptor object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteReceptor object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads ComprobanteReceptor object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteReceptor object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Loads ComprobanteReceptor object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <returns>ComprobanteReceptor object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so a failing Deserialize does not keep it
                ' open.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)
            Finally
                If Not fs Is Nothing Then
                    fs.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
#End Region
    End Class

    ''' <summary>
    ''' Elemento opcional para integrar la información no contemplada en este anexo.
    ''' </summary>
    <Serializable(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoComplementoConcepto

        ''' <summary>
        ''' The XmlAnyElement marker keeps extension content under its own names and namespaces.
        ''' Nothing in this class checks that content against any schema.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        Public Sub New()
            ' The list starts empty so elements can be added without a null check. When reading,
            ' the serializer fills it with every child element of the node in document order,
            ' whatever its name or namespace. An empty list or Nothing writes no children.
            Me.anyField = New List(Of System.Xml.XmlElement)
        End Sub

        ''' <summary>
        ''' Elementos de extensión incluidos en el concepto.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()> _
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region " Código para serializar y deserializar "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    ' This serializer reads and writes the XmlElement list without knowing any
                    ' extension schema.
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteConceptoComplementoConcepto object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ' Create a stream to serialize the object to.
                ms = New System.IO.MemoryStream
                ' Serializes the object
                Serializer.Serialize(ms, Me)
                ' Reset the stream and read it into a StreamReader
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' The stream was rewound above; without that, ReadToEnd would return an empty
                ' string.
                sr = New System.IO.StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoComplementoConcepto object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteConceptoComplementoConcepto object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so a failure leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoComplementoConcepto object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteConceptoComplementoConcepto object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoComplementoConcepto object from an XML string
        ''' </summary>
        ''' <param name="xml">XML document string value</param>
        ''' <returns>ComprobanteConceptoComplementoConcepto object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoComplementoConcepto
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A null xml throws ArgumentNullException here. A root element that does not match
                ' this class makes the serializer throw InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Saves current ComprobanteConceptoComplementoConcepto object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path where object xml will be stored</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try

                ' Serializing before the file is opened means a serialization failure leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()

                ' Create a new file stream to write the serialized object to a file
                Dim sfile As New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one and writes UTF-8.
                sw = sfile.CreateText()
                sw.WriteLine(xmlString)
                sw.Close()
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Loads ComprobanteConceptoComplementoConcepto object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteConceptoComplementoConcepto object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads ComprobanteConceptoComplementoConcepto object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteConceptoComplementoConcepto object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Loads ComprobanteConceptoComplementoConcepto object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <returns>ComprobanteConceptoComplementoConcepto object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoComplementoConcepto
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so a failing Deserialize does not keep it
                ' open.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)
            Finally
                If Not fs Is Nothing Then
                    fs.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
#End Region
    End Class

    ''' <summary>
    ''' Nodo opcional para asentar el número de cuenta predial del inmueble.
    ''' </summary>
    <Serializable(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoCuentaPredial

        ''' <summary>
        ''' numero is the only attribute of this node. Nothing omits it and an empty string writes
        ''' it empty.
        ''' </summary>
        Private numeroField As String

        ''' <summary>
        ''' Número de la cuenta predial.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

#Region " Código para serializar y deserializar "

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                End If
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ' Create a stream to serialize the object to.
                ms = New System.IO.MemoryStream
                ' Serializes the object
                Serializer.Serialize(ms, Me)
                ' Reset the stream and read it into a StreamReader
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' The stream was rewound above; without that, ReadToEnd would return an empty
                ' string.
                sr = New System.IO.StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoCuentaPredial object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteConceptoCuentaPredial object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            ' Both outputs are cleared first, so a failure leaves obj as Nothing.
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoCuentaPredial object from an XML string
        ''' </summary>
        ''' <param name="xml">string XML document value</param>
        ''' <param name="obj">ComprobanteConceptoCuentaPredial object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            ' The exception is discarded here, so a False result is the only sign of failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        ''' <summary>
        ''' Deserializes ComprobanteConceptoCuentaPredial object from an XML string
        ''' </summary>
        ''' <param name="xml">XML document string value</param>
        ''' <returns>ComprobanteConceptoCuentaPredial object</returns>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A null xml throws ArgumentNullException here. A root element that does not match
                ' this class makes the serializer throw InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoCuentaPredial)
            Finally
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Saves current ComprobanteConceptoCuentaPredial object into an XML document
        ''' </summary>
        ''' <param name="fileName">File path where object xml will be stored</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim sw As System.IO.StreamWriter = Nothing
            Try

                ' Serializing before the file is opened means a serialization failure leaves any
                ' existing file untouched.
                Dim xmlString As String = Serialize()

                ' Create a new file stream to write the serialized object to a file
                Dim sfile As New System.IO.FileInfo(fileName)
                ' CreateText creates the file or truncates an existing one and writes UTF-8.
                sw = sfile.CreateText()
                sw.WriteLine(xmlString)
                sw.Close()
            Finally
                If Not sw Is Nothing Then
                    sw.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Loads ComprobanteConceptoCuentaPredial object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteConceptoCuentaPredial object generated from XML string</param>
        ''' <param name="exception">Exception value (if any)</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads ComprobanteConceptoCuentaPredial object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <param name="obj">ComprobanteConceptoCuentaPredial object generated from XML string</param>
        ''' <returns>Boolean value</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        ''' <summary>
        ''' Loads ComprobanteConceptoCuentaPredial object from an XML file
        ''' </summary>
        ''' <param name="fileName">Xml file path</param>
        ''' <returns>ComprobanteConceptoCuentaPredial object</returns>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' FileMode.Open throws FileNotFoundException when the file does not exist.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs)
                Dim xmlString As String = sr.ReadToEnd()
                ' The file is closed before parsing, so a failing Deserialize does not keep it
                ' open.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlString)
            Finally
                If Not fs Is Nothing Then
                    fs.Dispose()
                End If
                If Not sr Is Nothing Then
                    sr.Dispose()
                End If
            End Try

        End Function
#End Region
    End Class

End Namespace
