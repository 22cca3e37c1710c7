' Maps the retention document's root element to an object, and converts it to and from XML text
' and files. One XmlSerializer, built lazily and shared by every instance, does the conversion.
' Serialize writes the whole object graph, including the child objects held in the properties
' below, into memory and returns it as a string, and SaveToFile writes that string to disk.
' LoadFromFile reads a file's text and hands it to Deserialize, which parses it back. Each
' throwing method has Boolean wrappers that turn any exception into a False result plus an
' exception out parameter, so callers can choose either style.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

#End Region

Namespace EntityObjects.cfdRetencionV1

    <Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
    DesignerCategoryAttribute("code"), _
    XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1"), _
    XmlRootAttribute(Namespace:="http://www.sat.gob.mx/esquemas/retencionpago/1", IsNullable:=False)> _
    Public Class Retenciones

#Region "Propiedades Publicas"

        ''' <summary>
        ''' Each child property starts with a new empty object, so a freshly built instance
        ''' serializes with empty Emisor, Receptor, Periodo, Totales, Complemento and Addenda
        ''' elements instead of leaving them out. Setting one of them to Nothing drops its element.
        ''' </summary>
        Public Property Emisor As RetencionesEmisor = New RetencionesEmisor

        Public Property Receptor As RetencionesReceptor = New RetencionesReceptor

        Public Property Periodo As RetencionesPeriodo = New RetencionesPeriodo

        Public Property Totales As RetencionesTotales = New RetencionesTotales

        Public Property Complemento As RetencionesComplemento = New RetencionesComplemento

        Public Property Addenda As RetencionesAddenda = New RetencionesAddenda

        <XmlAttribute>
        Public Property Version As String = "1.0"

        <XmlAttribute>
        Public Property FolioInt As String

        <XmlAttribute>
        Public Property Sello As String

        <XmlAttribute>
        Public Property NumCert As String

        <XmlAttribute>
        Public Property Cert As String

        ''' <summary>
        ''' Date is a value type, so this attribute is always written in xs:dateTime form. An unset
        ''' value still appears, as 0001-01-01T00:00:00.
        ''' </summary>
        <XmlAttribute>
        Public Property FechaExp As Date

        <XmlAttribute>
        Public Property CveRetenc As c_Retenciones

        <XmlAttribute>
        Public Property DescRetenc As String

        ''' <summary>
        ''' Holds the serializer once it is built. Being private and Shared, it never becomes part
        ''' of the XML output.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer

#End Region

#Region "Propiedades privadas"

        ''' <summary>
        ''' Builds the serializer on first use and hands back the same instance afterward, so the
        ''' cost of constructing an XmlSerializer for this type is paid once per process.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(Retenciones))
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

                ' Serializing leaves the stream position at the end. Rewinding to 0 lets the
                ' reader see the bytes just written; without it ReadToEnd would return an empty
                ' string.
                oMs.Seek(0, SeekOrigin.Begin)
                oSr = New StreamReader(oMs)
                xmlString = oSr.ReadToEnd()

                'Comments: Return the value to caller.
                Return xmlString
            Finally
                ' Disposing the reader also closes the MemoryStream it wraps, so the second
                ' Dispose only matters when the reader was never created.
                If Not oSr Is Nothing Then oSr.Dispose()
                If Not oMs Is Nothing Then oMs.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Clears both outputs first, so a failed parse leaves obj as Nothing and exception holding
        ''' the cause. Every exception is caught, so failure shows only through the False result.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Retenciones, ByRef exception As System.Exception) As Boolean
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
        ''' Same as the three-argument overload but discards the exception, for callers that only
        ''' need success or failure.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As Retenciones) As Boolean
            Dim exception As System.Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws on bad input. Nothing makes the StringReader constructor fail, and empty or
        ''' malformed text, or a root element that is not Retenciones in this namespace, makes the
        ''' serializer throw. The Object the serializer returns is converted to Retenciones on
        ''' return.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As Retenciones
            Dim oSr As StringReader = Nothing
            Try
                oSr = New StringReader(xml)
                Return Serializer.Deserialize(System.Xml.XmlReader.Create(oSr))
            Finally
                If Not oSr Is Nothing Then oSr.Dispose()
            End Try
        End Function

#End Region

#Region "Guardar y cargar desde archivo"

        ''' <summary>
        ''' Never throws: a serialization or write failure comes back as False with the exception
        ''' set. It calls the Overridable SaveToFile Sub, so overriding that Sub also changes this
        ''' wrapper.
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
        ''' Serializes before opening the file, so a serialization error leaves any existing file
        ''' untouched. CreateText creates the file or overwrites an existing one, and WriteLine adds
        ''' a line break after the XML.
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
                ' On success Close has already run. This releases the file handle when WriteLine
                ' throws; if CreateText threw, the writer is still Nothing.
                If Not streamWriter Is Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Resets obj and exception before loading, so the caller never sees values from an earlier
        ''' call when this returns False.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' FileMode.Open needs an existing file, so a missing path throws before anything is read.
        ''' The whole text is read and both streams closed before parsing, so the file is released
        ''' even if Deserialize throws, and the Finally disposals only repeat that.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Retenciones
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
