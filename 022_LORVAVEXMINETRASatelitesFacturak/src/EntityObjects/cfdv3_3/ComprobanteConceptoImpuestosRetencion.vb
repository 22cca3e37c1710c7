Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3_3

    ''' <summary>
    ''' One withheld tax on a concept line. All five values are attributes. The class does no
    ''' arithmetic, so the caller sets Importe alongside Base and TasaOCuota.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
      DesignerCategoryAttribute("code"), _
      XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoImpuestosRetencion
        ''' <summary>
        ''' No numeric field has a Specified flag, so Base, TasaOCuota and Importe are always
        ''' written, 0 included.
        ''' </summary>
        Private baseField As Decimal
        ''' <summary>
        ''' Impuesto is written exactly as set, so a code such as "002" needs its leading zeros in
        ''' the string. Nothing omits the attribute.
        ''' </summary>
        Private impuestoField As String
        ''' <summary>
        ''' A value type, so TipoFactor is always written. It holds the enum's default value until
        ''' assigned.
        ''' </summary>
        Private tipoFactorField As c_TipoFactor
        ''' <summary>
        ''' The six-position rule on TasaOCuota depends on the Decimal's scale, because digits are
        ''' written as held. A rate parsed from "0.160000" is written as "0.160000", but 16 / 100 is
        ''' written as "0.16".
        ''' </summary>
        Private tasaOCuotaField As Decimal
        Private importeField As Decimal

        ''' <summary>
        ''' Atributo requerido para señalar la base para el cálculo del impuesto, señalado en el
        ''' presente nodo, la determinación de la base se realiza de acuerdo con las disposiciones
        ''' fiscales vigentes.
        ''' </summary>
        <XmlAttribute()> _
        Public Property Base() As Decimal
            Get
                Return Me.baseField
            End Get
            Set(ByVal value As Decimal)
                Me.baseField = value
            End Set
        End Property

        ''' <summary>
        ''' Atributo requerido para señalar la clave de impuesto que se retiene, debe ser 
        ''' uno de los valores publicados en el portal del SAT.
        '''  001 | ISR
        '''  002 | IVA
        '''  003 | IEPS
        ''' </summary>
        <XmlAttribute()> _
        Public Property Impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set(ByVal value As String)
                Me.impuestoField = value
            End Set
        End Property

        ''' <summary>
        ''' Atributo requerido para señalar el tipo de factor al que se hace referencia.
        ''' </summary>
        <XmlAttribute()> _
        Public Property TipoFactor() As c_TipoFactor
            Get
                Return Me.tipoFactorField
            End Get
            Set(ByVal value As c_TipoFactor)
                Me.tipoFactorField = value
            End Set
        End Property

        ''' <summary>
        ''' Atributo para señalar el valor de la tasa o cuota del impuesto que se 
        ''' retiene por los conceptos amparados en el CFDI. Se expresa en números
        ''' decimales de seis posiciones para representar porcentajes.
        ''' </summary>
        <XmlAttribute()> _
        Public Property TasaOCuota() As Decimal
            Get
                Return Me.tasaOCuotaField
            End Get
            Set(ByVal value As Decimal)
                Me.tasaOCuotaField = value
            End Set
        End Property

        ''' <summary>
        ''' Atributo para señalar el importe del impuesto retenido que se genera.
        ''' </summary>
        <XmlAttribute()> _
        Public Property Importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(ByVal value As Decimal)
                Me.importeField = value
            End Set
        End Property

#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteConceptoImpuestosRetencion object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Dim xws As XmlWriterSettings = New XmlWriterSettings()
                ' This encoding shapes the stream bytes and the XML declaration. The string
                ' returned below is decoded again by the StreamReader.
                xws.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xws)
                ' The serializer flushes the writer on completion, so nothing is left buffered.
                Serializer.Serialize(writer, Me)
                ' Back to the start, since reading from the writer's end position returns an empty
                ' string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoImpuestosRetencion object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoImpuestosRetencion object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoImpuestosRetencion object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Both outputs are reset first, so obj is Nothing whenever False is returned.
            obj = Nothing
            Try
                obj = ComprobanteConceptoImpuestosRetencion.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Discards the exception, leaving only the Boolean result.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ComprobanteConceptoImpuestosRetencion
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A Nothing argument throws ArgumentNullException. Bad XML or the wrong root
                ' element throws InvalidOperationException. An encoding named in the text's
                ' declaration is ignored.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoImpuestosRetencion)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoImpuestosRetencion object into a file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            ' Any error from serializing or writing is returned in exception instead of
            ' propagating.
            exception = Nothing
            Try
                SaveToFile(fileName, encoding)
                Return True
            Catch e As System.Exception
                exception = e
                Return False
            End Try
        End Function

        Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
            Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
        End Function

        Public Overridable Sub SaveToFile(fileName As String)
            SaveToFile(fileName, System.Text.Encoding.UTF8)
        End Sub

        Public Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                ' Done before the file is opened, so a serialization error leaves an existing file
                ' untouched.
                Dim xml As String = Serialize(encoding)
                ' Written in the encoding that was passed. An existing file is replaced, and
                ' WriteLine adds a line break.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoImpuestosRetencion object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoImpuestosRetencion object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName, encoding)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoImpuestosRetencion, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoImpuestosRetencion) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoImpuestosRetencion
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteConceptoImpuestosRetencion
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' Throws FileNotFoundException when the file is absent. Only read access is
                ' requested.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs, encoding)
                'just in case
                Dim xmlData As String = sr.ReadToEnd()
                ' The file is fully read and closed before Deserialize runs, so it is not locked
                ' during parsing.
                sr.Close()
                fs.Close()

                Return Deserialize(xmlData)
            Finally
                If fs IsNot Nothing Then fs.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

#End Region

#Region "Serializer"

        ''' <summary>
        ''' Created on first use and reused for every later serialize and load call in this class.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

    End Class
End Namespace
