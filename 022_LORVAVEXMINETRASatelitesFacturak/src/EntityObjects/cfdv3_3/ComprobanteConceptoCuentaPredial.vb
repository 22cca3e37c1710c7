Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3_3

    ''' <summary>
    ''' Property tax account of a concept line. Its only value is the Numero attribute. A Numero of
    ''' Nothing omits the attribute and leaves an element with no attributes.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
      DesignerCategoryAttribute("code"), _
      XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoCuentaPredial
        Private numeroField As String

        ''' <summary>
        ''' Atributo opcional para integrar el número de cuenta predial con el que fue registrado el bien 
        ''' inmueble al que se hace referencia en el comprobante.
        ''' </summary>
        <XmlAttribute()> _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

#Region "Serialization"
        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Dim xws As XmlWriterSettings = New XmlWriterSettings()
                ' Encoding.UTF8 writes a byte order mark at the start of the stream. The
                ' StreamReader consumes it, so the returned string begins with the XML
                ' declaration, which names the chosen encoding.
                xws.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xws)
                Serializer.Serialize(writer, Me)
                ' Without this rewind, ReadToEnd would start after the written bytes and return an
                ' empty string.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New System.IO.StreamReader(ms)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoCuentaPredial object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoCuentaPredial object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Cleared first so that a failed parse never leaves an earlier object in obj.
            obj = Nothing
            Try
                obj = ComprobanteConceptoCuentaPredial.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The exception is discarded, so a False result is the only sign of failure.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ComprobanteConceptoCuentaPredial
            Dim sr As System.IO.StringReader = Nothing
            Try
                sr = New System.IO.StringReader(xml)
                ' The XmlReader reads text that is already decoded, so a declared encoding has no
                ' effect. Parse errors surface as InvalidOperationException.
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoCuentaPredial)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoCuentaPredial object into a file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            ' Any failure, in serializing or in writing, comes back through exception instead of
            ' being thrown.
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
                ' Runs before the file is created, so a failure here does not truncate an existing
                ' file.
                Dim xml As String = Serialize(encoding)
                ' The file is always written as UTF-8. The encoding argument reaches only
                ' Serialize.
                sw = New System.IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoCuentaPredial object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoCuentaPredial object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoCuentaPredial
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteConceptoCuentaPredial
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' Throws FileNotFoundException if the file does not exist. Only read access is
                ' requested.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
                ' A byte order mark in the file takes precedence over this encoding.
                sr = New System.IO.StreamReader(fs, encoding)
                'just in case
                Dim xmlData As String = sr.ReadToEnd()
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
        ''' Shared by all instances and created lazily by the first serialize or load call.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
                End If
                Return sSerializer
            End Get
        End Property
#End Region
    End Class
End Namespace
