Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3_3

    ''' <summary>
    ''' Nodo opcional donde se incluyen los complementos del concepto.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
      DesignerCategoryAttribute("code"), _
      XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoComplementoConcepto

        ''' <summary>
        ''' Keeps each complement as a raw XmlElement, so complements of any schema can be carried
        ''' without a typed class for them. Any has Order:=0, so an element member added to this
        ''' class must also carry an Order, or the XmlSerializer constructor throws.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)


        Public Sub New()
            ' Starts empty rather than Nothing so callers can Add directly. An empty list writes
            ' no child elements, and so does Nothing assigned through the setter.
            anyField = New List(Of System.Xml.XmlElement)()
        End Sub

        ''' <summary>
        '''Any element
        ''' </summary>
        <XmlAnyElement(Order:=0)> _
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Serializes current ComprobanteConceptoComplementoConcepto object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Dim xws As XmlWriterSettings = New XmlWriterSettings()
                ' This encoding sets the bytes in the memory stream and the encoding named in the
                ' XML declaration. The StreamReader below decodes those bytes from a byte order
                ' mark if one is present, and in this same encoding otherwise.
                xws.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xws)
                ' XmlSerializer.Serialize flushes the writer when it finishes, so the stream holds
                ' the whole document at this point.
                Serializer.Serialize(writer, Me)
                ' Rewinding is required. The writer leaves the position at the end, and ReadToEnd
                ' from there returns an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoComplementoConcepto object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoComplementoConcepto object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoComplementoConcepto object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Both outputs are reset before the attempt. After a failure obj is Nothing and
            ' exception holds the cause.
            obj = Nothing
            Try
                obj = ComprobanteConceptoComplementoConcepto.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ComprobanteConceptoComplementoConcepto
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' Nothing for xml throws ArgumentNullException here. Malformed text or an
                ' unexpected root element makes Deserialize throw InvalidOperationException. The
                ' text is already decoded, so any encoding in its declaration is ignored.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoComplementoConcepto object into a file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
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
                ' Serializing before the file is opened means a serialization error leaves an
                ' existing file as it was.
                Dim xml As String = Serialize(encoding)
                ' The file bytes are in the encoding that was passed. False overwrites
                ' an existing file, and WriteLine appends a line break.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoComplementoConcepto object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoComplementoConcepto object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoComplementoConcepto
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteConceptoComplementoConcepto
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New System.IO.StreamReader(fs, encoding)
                'just in case
                Dim xmlData As String = sr.ReadToEnd()
                ' The whole file is read and both streams are closed before parsing, so the file
                ' is not held open during deserialization. The Finally disposals then have nothing
                ' left to release.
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
        ''' Built once on first use and shared by every call, because constructing an XmlSerializer
        ''' is costly.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

    End Class
End Namespace
