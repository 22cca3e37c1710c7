' Models the receiver of a retention document. Its single child element is either a foreign or a
' domestic receiver, chosen by the runtime type of Item, and it also carries a Nacionalidad
' attribute. It has the same string and file round trip as the other types in this namespace. A
' shared, lazily created XmlSerializer converts the object: Serialize and Deserialize work on
' text, SaveToFile and LoadFromFile add file access, and the Boolean overloads report failures
' through a False result and an exception out parameter.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

#End Region

Namespace EntityObjects.cfdRetencionV1

    <Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
    DesignerCategoryAttribute("code"), _
    XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
    Public Class RetencionesReceptor

#Region "Propiedades publicas"

        ''' <summary>
        ''' The element name follows Item's runtime type: a RetencionesReceptorExtranjero writes
        ''' Extranjero and a RetencionesReceptorNacional writes Nacional. When reading, the element
        ''' name decides which of the two is created. Any other type makes serialization throw, and
        ''' Nothing writes no child element.
        ''' </summary>
        <XmlElement("Extranjero", GetType(RetencionesReceptorExtranjero)),
            XmlElement("Nacional", GetType(RetencionesReceptorNacional))>
        Public Property Item() As Object

        ''' <summary>
        ''' Set independently of Item; nothing in this class checks that the attribute matches the
        ''' chosen child element, so callers must keep the two consistent.
        ''' </summary>
        <XmlAttribute>
        Public Property Nacionalidad As RetencionesReceptorNacionalidad

#End Region

#Region "Propiedades privadas"

        ''' <summary>
        ''' Shared cache for this type's serializer, filled by the Serializer property below.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

#End Region

#Region "Propiedades Privadas"

        ''' <summary>
        ''' Builds the serializer once, on first access, and returns that same instance afterward.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(RetencionesReceptor))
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

                ' Rewinds the stream so the reader starts at the first byte written. Left at the
                ' end, ReadToEnd would return an empty string.
                oMs.Seek(0, SeekOrigin.Begin)
                oSr = New StreamReader(oMs)
                xmlString = oSr.ReadToEnd()

                'Comments: Return the value to caller.
                Return xmlString
            Finally
                ' Closing the reader closes the wrapped stream as well, so the second Dispose only
                ' matters when the reader was never created.
                If Not oSr Is Nothing Then oSr.Dispose()
                If Not oMs Is Nothing Then oMs.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Any exception from parsing is caught. The caller gets False, obj set to Nothing and the
        ''' exception in the out parameter.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor, ByRef exception As System.Exception) As Boolean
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
        ''' For callers that only need a yes or no; the exception is thrown away.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptor) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws for Nothing input, for malformed XML, and for a child element other than
        ''' Extranjero or Nacional if the serializer rejects it.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptor
            Dim oSr As StringReader = Nothing
            Try
                oSr = New StringReader(xml)
                Return Serializer.Deserialize(System.Xml.XmlReader.Create(oSr))
            Finally
                If Not oSr Is Nothing Then oSr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Catches every exception from the Sub overload, which is Overridable, so a subclass can
        ''' change what gets written here.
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
        ''' Serializes first, then creates or overwrites the file, so a failed serialization leaves
        ''' the old file intact. A line break follows the XML.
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
        ''' Clears obj and exception up front, so stale values never remain after a failed load.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptor) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' The file must exist, since FileMode.Open does not create it. Its full text is read and
        ''' the handles closed before parsing, so a parse error does not hold the file open.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptor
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
