' Represents a foreign receiver as two XML attributes, and is one of the two types
' RetencionesReceptor.Item may hold, written there as the Extranjero element. The class also has
' its own round trip for use on its own. A shared XmlSerializer is created on first use; Serialize
' and Deserialize convert between the object and a string, and SaveToFile and LoadFromFile add
' reading and writing a file around them. The Boolean overloads catch every exception and return
' it through an out parameter instead of throwing.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

#End Region

Namespace EntityObjects.cfdRetencionV1

    ''' <summary>
    ''' Declared as an anonymous XML type in the retention namespace, matching the sibling receiver
    ''' and issuer types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
    Serializable(), _
    DesignerCategoryAttribute("code"), _
    XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
    Public Class RetencionesReceptorExtranjero

#Region "Propiedades Publicas"

        ''' <summary>
        ''' Both attributes are strings, and one left as Nothing is not written at all.
        ''' </summary>
        <XmlAttribute>
        Public Property NumRegIdTrib As String

        <XmlAttribute>
        Public Property NomDenRazSocR As String

        ''' <summary>
        ''' Holds this type's serializer after the first call; it is shared by all instances.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

#End Region

#Region "Propiedades Privadas"

        ''' <summary>
        ''' Creates the serializer lazily and reuses it, so only the first conversion pays for
        ''' building it.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(RetencionesReceptorExtranjero))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

#Region "Metodos Publicos"

        Overridable Function Serialize() As String
            Dim oSr As StreamReader = Nothing
            Dim oMs As MemoryStream = Nothing
            Dim xmlString As String
            Try
                oMs = New MemoryStream()

                ' Comments: The MemoryStream is the first parameter
                Serializer.Serialize(oMs, Me)

                ' After writing, the position is at the end of the stream. Seeking to 0 is what
                ' lets ReadToEnd return the XML instead of an empty string.
                oMs.Seek(0, SeekOrigin.Begin)
                oSr = New StreamReader(oMs)
                xmlString = oSr.ReadToEnd()

                'Comments: Return the value to caller.
                Return xmlString
            Finally
                ' The reader owns the MemoryStream and closes it. The explicit stream Dispose
                ' covers a failure before the reader existed.
                If Not oSr Is Nothing Then oSr.Dispose()
                If Not oMs Is Nothing Then oMs.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Outputs are cleared first. Success gives True and the object; any exception gives False,
        ''' Nothing and the exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorExtranjero, ByRef exception As System.Exception) As Boolean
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
        ''' Calls the three-argument overload and ignores the exception it returns.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorExtranjero) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws on failure: Nothing fails in StringReader, and malformed or mismatched XML fails
        ''' in the serializer.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptorExtranjero
            Dim oSr As StringReader = Nothing
            Try
                oSr = New StringReader(xml)
                Return Serializer.Deserialize(System.Xml.XmlReader.Create(oSr))
            Finally
                If Not oSr Is Nothing Then oSr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Wraps the Overridable Sub and converts any exception into a False result with the
        ''' exception set.
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing
            Try
                SaveToFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The XML string is produced before the file is opened, so a serialization error never
        ''' overwrites an existing file. CreateText replaces any existing content, and WriteLine
        ''' appends a line break.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim fileInfo As FileInfo = New FileInfo(fileName)
                streamWriter = fileInfo.CreateText()
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If Not streamWriter Is Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Resets obj and exception, then reports success through the return value instead of by
        ''' throwing.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorExtranjero, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
                Return False
            End Try
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorExtranjero) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' A missing file throws at the FileStream constructor. All text is read and the streams
        ''' closed before parsing, and the Finally disposals only repeat that close.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptorExtranjero
            Dim fileStream As FileStream = Nothing
            Dim streamReader As StreamReader = Nothing
            Try
                fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                streamReader = New StreamReader(fileStream)
                Dim xmlString As String = streamReader.ReadToEnd()
                streamReader.Close()
                fileStream.Close()
                Return Deserialize(xmlString)
            Finally
                If Not fileStream Is Nothing Then fileStream.Dispose()
                If Not streamReader Is Nothing Then streamReader.Dispose()
            End Try
        End Function

#End Region

    End Class

End Namespace
