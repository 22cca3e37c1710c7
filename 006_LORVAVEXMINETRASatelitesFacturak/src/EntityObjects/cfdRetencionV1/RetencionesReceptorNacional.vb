#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

#End Region

Namespace EntityObjects.cfdRetencionV1

    ''' <summary>
    ''' Declared as an anonymous type in the same retention namespace as the other receiver types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
    Serializable(), _
    DesignerCategoryAttribute("code"), _
    XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1")> _
    Public Class RetencionesReceptorNacional

#Region "Propiedades Publicas"

        ''' <summary>
        ''' Each of the three string attributes is omitted when Nothing, so only the values set
        ''' appear in the output.
        ''' </summary>
        <XmlAttribute>
        Public Property RFCRecep As String

        <XmlAttribute>
        Public Property NomDenRazSocR As String

        <XmlAttribute>
        Public Property CURPR As String

        ''' <summary>
        ''' Shared storage for the serializer, created by the Serializer property on first use.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

#End Region

#Region "Propiedades Privadas"

        ''' <summary>
        ''' Builds the serializer the first time it is needed and reuses it after that.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(RetencionesReceptorNacional))
                End If
                Return sSerializer
            End Get
        End Property

#End Region

#Region "Metodos publicos"

        Overridable Function Serialize() As String
            Dim oSr As StreamReader = Nothing
            Dim oMs As MemoryStream = Nothing
            Dim xmlString As String
            Try
                oMs = New MemoryStream()

                ' Comments: The MemoryStream is the first parameter
                Serializer.Serialize(oMs, Me)

                ' Returns to the start of the buffer before reading; otherwise the reader starts
                ' at the end and gets an empty string.
                oMs.Seek(0, SeekOrigin.Begin)
                oSr = New StreamReader(oMs)
                xmlString = oSr.ReadToEnd()

                'Comments: Return the value to caller.
                Return xmlString
            Finally
                ' The reader's Dispose also closes the MemoryStream, so the stream's own Dispose
                ' only matters when the reader was never created.
                If Not oSr Is Nothing Then oSr.Dispose()
                If Not oMs Is Nothing Then oMs.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Clears the outputs, then catches any exception from parsing. The caller sees True and
        ''' the object, or False, Nothing and the exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorNacional, ByRef exception As System.Exception) As Boolean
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
        ''' Returns only the success flag and discards the exception.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesReceptorNacional) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Lets errors propagate: Nothing fails in StringReader, and malformed text or an
        ''' unexpected root element fails in the serializer.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As RetencionesReceptorNacional
            Dim oSr As StringReader = Nothing
            Try
                oSr = New StringReader(xml)
                Return Serializer.Deserialize(System.Xml.XmlReader.Create(oSr))
            Finally
                If Not oSr Is Nothing Then oSr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Turns any failure of the Overridable Sub into False with the exception set, so this
        ''' overload never throws.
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
        ''' Serializing before opening the file keeps an existing file intact when serialization
        ''' fails. CreateText overwrites the file, and WriteLine appends a line break after the XML.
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
        ''' Clears both outputs first, so a False result never carries values from an earlier call.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorNacional, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesReceptorNacional) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' FileMode.Open throws for a missing file. The text is read in full and the streams closed
        ''' before parsing, so a parse error does not keep the file locked.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As RetencionesReceptorNacional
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
