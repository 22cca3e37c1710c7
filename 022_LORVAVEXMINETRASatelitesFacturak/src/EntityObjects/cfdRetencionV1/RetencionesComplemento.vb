' Carries an XML complement element with free-form content: an XmlAnyElement list keeps each child
' node as an XmlElement instead of mapping it to typed members. One lazily created XmlSerializer,
' shared across the type, does all conversion work. Serialize and the string-based Deserialize are
' the core, and SaveToFile and LoadFromFile wrap them with reading and writing of files. Throwing
' versions sit beside Boolean versions that trap every exception, report False and optionally pass
' the caught exception out by reference.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Namespace EntityObjects.cfdRetencionV1
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
Public Class RetencionesComplemento

    Private anyField As List(Of System.Xml.XmlElement)

    ''' <summary>
    ''' On read, the serializer places every child element it meets into this list, and on write it
    ''' emits each list item back as a child element, so arbitrary complement content survives a
    ''' round trip.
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

    ''' <summary>
    ''' The list exists from construction, so Any.Add works on a new instance; setting Any to
    ''' Nothing brings back the null case.
    ''' </summary>
    Sub New()
        Me.anyField = New List(Of XmlElement)
    End Sub

    ''' <summary>
    ''' Assigned the first time Serializer is read and kept for the life of the process, so later
    ''' calls skip building a new serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(RetencionesComplemento))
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

            ' Rewinding is required because serializing leaves the position at the end of the
            ' stream, where ReadToEnd would read nothing.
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
    ''' Any exception from parsing, such as malformed markup or a Nothing string, is caught. The
    ''' method then returns False with obj Nothing and the exception exposed to the caller.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = RetencionesComplemento.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same as the three-argument form, but the exception is discarded, so callers only learn
    ''' success or failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesComplemento) As Boolean
        Dim exception As Exception = Nothing
        Return RetencionesComplemento.Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Lets exceptions propagate; callers that want a Boolean result instead use the overloads
    ''' above.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As RetencionesComplemento
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), RetencionesComplemento)
        Finally
            If stringReader IsNot Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)

            ' An existing file at fileName is overwritten, not appended to, and the written text
            ' ends with an extra line break after the XML.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = RetencionesComplemento.LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesComplemento) As Boolean
        Dim exception As Exception = Nothing
        Return RetencionesComplemento.LoadFromFile(fileName, obj, exception)
    End Function


    ''' <summary>
    ''' The file is fully read and closed before Deserialize runs, so a parse failure never leaves
    ''' the file open. FileNotFoundException and similar errors propagate from here and become False
    ''' in the Boolean overloads.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesComplemento
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return RetencionesComplemento.Deserialize(xmlString)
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
