' Holds an open-ended run of XML elements and converts it to and from XML text or files with
' XmlSerializer. The Any list receives every child element unchanged, so content the class does
' not model survives a round trip. Serialize and the one-argument Deserialize do the conversion on
' strings. SaveToFile and LoadFromFile add file I/O around them, and the ByRef overloads turn any
' exception into a False result. All paths share the one XmlSerializer that the Serializer
' property builds on first use.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.IO

Namespace EntityObjects.cfdv2
''' <summary>
''' AnonymousType:=True makes this XML type part of its parent's definition rather than a named type
''' of its own. The Namespace argument places this type's XML in that namespace.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
Public Class ComprobanteAddenda

    ''' <summary>
    ''' This list is created in the constructor, so Any is a usable empty list until a caller
    ''' replaces it through the setter.
    ''' </summary>
    Private anyField As List(Of System.Xml.XmlElement)

    '''<remarks/>
    Public Sub New()
        MyBase.New()
        Me.anyField = New List(Of System.Xml.XmlElement)()
    End Sub

    '''<remarks/>
    <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)> _
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            ' XmlAnyElement is the only element mapping here. On read, the serializer puts every
            ' child element into this list. On write, it emits each item back as a child element,
            ' in list order.
            Return Me.anyField
        End Get
        Set(value As List(Of System.Xml.XmlElement))
            Me.anyField = value
        End Set
    End Property


#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteAddenda object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' The serializer leaves the stream positioned at its end. Seeking back to 0 is what
            ' lets ReadToEnd return the document instead of an empty string.
            Serializer.Serialize(memoryStream, Me)
            memoryStream.Seek(0, SeekOrigin.Begin)
            xmlReader = New StreamReader(memoryStream)

            Return xmlReader.ReadToEnd()
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

            If memoryStream IsNot Nothing Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an ComprobanteAddenda object
    ''' </summary>
    ''' <returns>ComprobanteAddenda object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteAddenda object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As [Exception]) As Boolean
        ' Both outputs are cleared first. On failure obj is Nothing and exception holds the caught
        ' error; on success exception stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteAddenda) As Boolean
        ' The caught exception is discarded, so a caller of this overload learns only True or
        ' False.
        Dim exception As [Exception] = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteAddenda

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' XmlSerializer.Deserialize throws InvalidOperationException when the text is not
            ' well-formed or its root is not the element this type maps to. A Nothing xml argument
            ' fails earlier, in the StringReader constructor.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteAddenda)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteAddenda object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">out Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As [Exception]) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        Dim streamWriter As StreamWriter = Nothing

        Try
            ' The XML text is produced before the file is opened, so a serialization error leaves
            ' any existing file at fileName untouched.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

            ' CreateText creates the file or overwrites an existing one, writing UTF-8. WriteLine
            ' then adds a line terminator after the document.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an ComprobanteAddenda object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteAddenda object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteAddenda
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' FileMode.Open requires the file to exist, so a missing path throws
            ' FileNotFoundException, which the ByRef overloads report as False.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If

            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "Helper Functions And Properties"

    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' The serializer is built once and then reused by every instance and shared method of
            ' this class, because constructing an XmlSerializer is costly.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ComprobanteAddenda))
            End If
            Return sSerializer
        End Get
    End Property

#End Region

End Class
End Namespace
