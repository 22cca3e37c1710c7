' Wraps an XML addenda element whose content is free-form: one XmlAnyElement property collects its
' child elements as raw XmlElement objects, so no fixed schema is needed for what it carries. A
' shared XmlSerializer, built lazily, backs every conversion. Serialize produces a string,
' Deserialize parses one back, and SaveToFile and LoadFromFile add file I/O on top of those two.
' Each operation has a throwing form, plus Boolean forms that catch any exception, return False
' and can hand the exception back through a ByRef parameter.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Namespace EntityObjects.cfdRetencionV1
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
Public Class RetencionesAddenda

    Private anyField As List(Of System.Xml.XmlElement)

    ''' <summary>
    ''' Child elements found while reading are collected here, and on writing each item is emitted
    ''' as a child element, so content the class has no typed members for still round-trips.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute()> _
    Public Property Any() As List(Of System.Xml.XmlElement)
        Get
            Return Me.anyField
        End Get
        Set(value As List(Of System.Xml.XmlElement))
            Me.anyField = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with an empty list so callers can add elements right away; assigning Nothing through
    ''' the setter removes that guarantee.
    ''' </summary>
    Sub New()
        Me.anyField = New List(Of XmlElement)
    End Sub

    ''' <summary>
    ''' Built on first use and then reused by every instance and shared method, so the serializer
    ''' for this type is constructed only once in the normal case.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(RetencionesAddenda))
            End If

            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim myStreamReader As StreamReader = Nothing
        Dim myMemoryStream As MemoryStream = Nothing

        Try
            myMemoryStream = New MemoryStream()

            Serializer.Serialize(myMemoryStream, Me)

            ' Writing leaves the stream position at the end; without seeking back to 0, ReadToEnd
            ' would return an empty string.
            myMemoryStream.Seek(0, SeekOrigin.Begin)

            myStreamReader = New StreamReader(myMemoryStream)
            Return myStreamReader.ReadToEnd()
        Finally
            If myStreamReader IsNot Nothing Then
                myStreamReader.Dispose()
            End If

            If myMemoryStream IsNot Nothing Then
                myMemoryStream.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Never throws. Any failure, including a Nothing or malformed xml, gives False, leaves obj as
    ''' Nothing and puts the cause in exception.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As RetencionesAddenda, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = RetencionesAddenda.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function


    Public Shared Function Deserialize(xml As String, ByRef obj As RetencionesAddenda) As Boolean
        Dim exception As Exception = Nothing
        Return RetencionesAddenda.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on bad input; the Boolean overloads above turn such failures into a False result.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As RetencionesAddenda
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), RetencionesAddenda)
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)

            ' CreateText creates the file or overwrites an existing one, and WriteLine adds a line
            ' break after the XML.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As RetencionesAddenda, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = RetencionesAddenda.LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As RetencionesAddenda) As Boolean
        Dim exception As Exception = Nothing
        Return RetencionesAddenda.LoadFromFile(fileName, obj, exception)
    End Function


    ''' <summary>
    ''' Reads the whole file and closes it before parsing, so the handle is released even when the
    ''' XML turns out invalid. A missing file throws here, and the Boolean overloads report that as
    ''' False.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String) As RetencionesAddenda
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return RetencionesAddenda.Deserialize(xmlString)
        Finally
            If file IsNot Nothing Then
                file.Dispose()
            End If

            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function
End Class
End Namespace
