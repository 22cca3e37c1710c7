Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3_3

    ''' <summary>
    ''' Customs data for a concept line, carried as a single string attribute.
    ''' </summary>
    <Serializable(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
      DesignerCategoryAttribute("code"), _
      XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
    Public Class ComprobanteConceptoInformacionAduanera
        ''' <summary>
        ''' The structure described on NumeroPedimento is neither built nor split here. The string
        ''' is written exactly as set, including its separators, and Nothing omits the attribute.
        ''' </summary>
        Private numeroPedimentoField As String

        ''' <summary>
        ''' Atributo requerido para incorporar la información aduanera referente a la importación de los bienes que se 
        ''' amparan en el comprobante. Debe contener la siguiente estructura: 
        ''' 
        ''' Número de Autorización de la Agencia Aduanal que ejecutó el pedimento
        ''' 
        ''' Últimos 2 dígitos del año de validación seguido de un guión (-) como
        ''' separador 
        ''' 
        ''' Número de la aduana por donde entró la mercancía 
        ''' 
        ''' Guión (-) como separador 
        ''' 
        ''' Número de patente aduanal 
        ''' 
        ''' Guión (-) como separador 
        ''' 
        ''' Cuatro dígitos del último bloque que corresponden al numerador consecutivo
        ''' de la patente aduanal
        ''' </summary>
        <XmlAttribute()> _
        Public Property NumeroPedimento() As String
            Get
                Return Me.numeroPedimentoField
            End Get
            Set(ByVal value As String)
                Me.numeroPedimentoField = value
            End Set
        End Property

#Region "Serialization"
        ''' <summary>
        ''' Serializes current ComprobanteConceptoInformacionAduanera object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
            Dim sr As System.IO.StreamReader = Nothing
            Dim ms As System.IO.MemoryStream = Nothing
            Try
                ms = New System.IO.MemoryStream()
                Dim xws As XmlWriterSettings = New XmlWriterSettings()
                ' Sets both the bytes written to the memory stream and the encoding stated in the
                ' XML declaration.
                xws.Encoding = encoding
                Dim writer As XmlWriter = XmlWriter.Create(ms, xws)
                ' The serializer flushes the writer at the end, so every byte is in the stream
                ' before it is rewound.
                Serializer.Serialize(writer, Me)
                ' Reading starts where the writer stopped unless the stream is rewound, which
                ' would give an empty string.
                ms.Seek(0, SeekOrigin.Begin)
                ' Detects UTF-8 or UTF-16 from a byte order mark. Without one, the bytes are read
                ' in the writing encoding.
                sr = New System.IO.StreamReader(ms, encoding)
                Return sr.ReadToEnd()
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoInformacionAduanera object into an XML document
        ''' </summary>
        ''' <returns>string XML value</returns>
        Public Overridable Function Serialize() As String
            Return Serialize(System.Text.Encoding.UTF8)
        End Function

        ''' <summary>
        ''' Deserializes workflow markup into an ComprobanteConceptoInformacionAduanera object
        ''' </summary>
        ''' <param name="xml">string workflow markup to deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoInformacionAduanera object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
            exception = Nothing
            ' Reset before the attempt. On failure obj stays Nothing and exception explains why.
            obj = Nothing
            Try
                obj = ComprobanteConceptoInformacionAduanera.Deserialize(xml)
                Return True
            Catch ex As System.Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Convenience form that drops the exception and reports only True or False.
        ''' </summary>
        Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoInformacionAduanera) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(xml As String) As ComprobanteConceptoInformacionAduanera
            Dim sr As System.IO.StringReader = Nothing
            Try
                ' A Nothing argument throws ArgumentNullException. Text that is not this element
                ' throws InvalidOperationException.
                sr = New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoInformacionAduanera)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Serializes current ComprobanteConceptoInformacionAduanera object into a file
        ''' </summary>
        ''' <param name="fileName">full path of outupt xml file</param>
        ''' <param name="exception">output Exception value if failed</param>
        ''' <returns>true if can serialize and save into file; otherwise, false</returns>
        Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
            ' Failures from Serialize, from opening the file, and from writing are all caught and
            ' returned through exception.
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
                ' Serialized before the StreamWriter opens the file, so an exception here leaves
                ' any existing file intact.
                Dim xml As String = Serialize(encoding)
                ' Writes in the encoding argument and replaces an existing file.
                ' WriteLine adds a trailing line break.
                sw = New System.IO.StreamWriter(fileName, False, encoding)
                sw.WriteLine(xml)
                sw.Close()
            Finally
                If sw IsNot Nothing Then sw.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes xml markup from file into an ComprobanteConceptoInformacionAduanera object
        ''' </summary>
        ''' <param name="fileName">string xml file to load and deserialize</param>
        ''' <param name="obj">Output ComprobanteConceptoInformacionAduanera object</param>
        ''' <param name="exception">output Exception value if deserialize failed</param>
        ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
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

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoInformacionAduanera, ByRef exception As System.Exception) As Boolean
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoInformacionAduanera) As Boolean
            Dim exception As System.Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoInformacionAduanera
            Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
        End Function

        Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteConceptoInformacionAduanera
            Dim fs As System.IO.FileStream = Nothing
            Dim sr As System.IO.StreamReader = Nothing
            Try
                ' A missing file throws FileNotFoundException before anything is read.
                fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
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
        ''' One serializer for the class, built on first use and reused afterwards to avoid
        ''' rebuilding it on every call.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteConceptoInformacionAduanera))
                End If
                Return sSerializer
            End Get
        End Property
#End Region
    End Class
End Namespace
