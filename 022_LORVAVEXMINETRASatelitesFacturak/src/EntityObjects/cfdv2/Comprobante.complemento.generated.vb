' Wraps an arbitrary list of XML elements and moves it between objects, XML strings and files via
' XmlSerializer. Serialize produces the text that SaveToFile writes. LoadFromFile reads a whole
' file into a string and hands it to Deserialize. Each three-overload group has a throwing core
' plus ByRef forms that catch exceptions and return False instead. One lazily created
' XmlSerializer, held in a shared field, serves every call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.IO

Namespace EntityObjects.cfdv2
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.6387"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
Public Class ComprobanteComplemento

    ''' <summary>
    ''' This is the backing list for Any. It is never Nothing after construction unless a caller
    ''' assigns Nothing through the setter.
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
            ' No other member maps to an element, so XmlAnyElement captures every child element as
            ' an XmlElement. Any XML placed in this list is written back out as-is.
            Return Me.anyField
        End Get
        Set(value As List(Of System.Xml.XmlElement))
            Me.anyField = value
        End Set
    End Property

#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteComplemento object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' Serialization targets memory first so the complete document can be read back as one
            ' string.
            Serializer.Serialize(memoryStream, Me)
            ' Rewinding is required. Without it, ReadToEnd starts at the end of the written bytes
            ' and yields an empty string.
            memoryStream.Seek(0, SeekOrigin.Begin)
            xmlReader = New StreamReader(memoryStream)

            ' The Finally block disposes the reader and the stream whether or not Serialize threw.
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
    ''' Deserializes workflow markup into an ComprobanteComplemento object
    ''' </summary>
    ''' <returns>ComprobanteComplemento object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteComplemento object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        ' obj is reset so that a caller checking it after a False result never sees a stale object
        ' from an earlier call.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteComplemento) As Boolean
        ' This passes a throwaway variable, dropping the exception and keeping only the Boolean
        ' outcome.
        Dim exception As [Exception] = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteComplemento

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' XmlReader.Create over the string feeds the serializer. The Object result is cast to
            ' ComprobanteComplemento. Malformed XML or an unexpected root element raises
            ' InvalidOperationException.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteComplemento)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteComplemento object into file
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
            ' Serializing before FileInfo.CreateText means a failure here never truncates the
            ' target file.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

            ' An existing file is overwritten, not appended to. The written text gains a trailing
            ' line terminator from WriteLine.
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
    ''' Deserializes xml markup from file into an ComprobanteComplemento object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteComplemento object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As [Exception]) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteComplemento
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' The file is opened read-only. A missing file or a directory that does not exist
            ' throws here, before any parsing.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            ' The reader and stream are closed before Deserialize runs, so the file is no longer
            ' held open while the text is parsed.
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
            If sSerializer Is Nothing Then
                ' This is created on first use only. Later calls reuse the same instance, avoiding
                ' the cost of building a new XmlSerializer each time.
                sSerializer = New XmlSerializer(GetType(ComprobanteComplemento))
            End If
            Return sSerializer
        End Get
    End Property

#End Region
End Class
End Namespace
