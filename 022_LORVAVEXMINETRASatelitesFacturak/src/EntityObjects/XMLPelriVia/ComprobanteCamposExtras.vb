' Maps a flat record of nine string values to and from XML with XmlSerializer, each value written
' as its own child element. Serialize turns the object into text through an in-memory stream, and
' Deserialize parses text back into a new object. SaveToFile and LoadFromFile only add a file
' write or a whole-file read around those two calls. One serializer per class is built on first
' use and shared by every instance. The overloads with ByRef arguments call the throwing versions
' and report any failure as False, handing back the exception.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.XMLPelriVia
''' <summary>
''' Every property is a string, so amounts such as totalMN travel as text exactly as they were set;
''' nothing here parses or checks them. A property left as Nothing is omitted from the XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class ComprobanteCamposExtras
    
    Private cFDField As String
    
    Private sucursalField As String
    
    Private tipoMonedaField As String
    
    Private totalMNField As String
    
    Private totalImpuestoTrasladosMNField As String
    
    Private totalImpuestoRetenidoMNField As String
    
    Private estadoCFDField As String
    
    Private addendaField As String
    
    Private importeLetraField As String

    ''' <summary>
    ''' Shared by all instances. It stays Nothing until the Serializer property first needs it.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CFD() As String
        Get
            Return Me.cFDField
        End Get
        Set
            Me.cFDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Sucursal() As String
        Get
            Return Me.sucursalField
        End Get
        Set
            Me.sucursalField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property tipoMoneda() As String
        Get
            Return Me.tipoMonedaField
        End Get
        Set
            Me.tipoMonedaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property totalMN() As String
        Get
            Return Me.totalMNField
        End Get
        Set
            Me.totalMNField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property totalImpuestoTrasladosMN() As String
        Get
            Return Me.totalImpuestoTrasladosMNField
        End Get
        Set
            Me.totalImpuestoTrasladosMNField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property totalImpuestoRetenidoMN() As String
        Get
            Return Me.totalImpuestoRetenidoMNField
        End Get
        Set
            Me.totalImpuestoRetenidoMNField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property EstadoCFD() As String
        Get
            Return Me.estadoCFDField
        End Get
        Set
            Me.estadoCFDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property addenda() As String
        Get
            Return Me.addendaField
        End Get
        Set
            Me.addendaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property importeLetra() As String
        Get
            Return Me.importeLetraField
        End Get
        Set
            Me.importeLetraField = value
        End Set
    End Property

    ''' <summary>
    ''' Building an XmlSerializer for a type is costly, so it is made once. Every call after the
    ''' first returns the same object.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ComprobanteCamposExtras))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the object into a memory stream, then reads the bytes back as text. The result
    ''' therefore includes the XML declaration along with the elements.
    ''' </summary>
    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Serialize leaves the stream position at the end. Without rewinding to 0, ReadToEnd
            ' would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Sets obj and exception to Nothing first, so a failed call never leaves a value from an
    ''' earlier call. Any error, including a Nothing xml argument, is caught, and the result is
    ''' False.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteCamposExtras, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing

        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the caught exception is dropped, so the caller only
    ''' learns success or failure.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteCamposExtras) As Boolean

        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)

    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteCamposExtras

        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            ' Throws for malformed text or for a root element the serializer does not expect. An
            ' empty string fails because the root element is missing.
            Return Serializer.Deserialize(XmlReader.Create(sr))
        Finally
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns False and passes back the exception instead of throwing. Nothing is rethrown.
    ''' </summary>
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

        Dim sw As StreamWriter = Nothing

        Try

            Dim xml As String = Serialize()

            Dim fi As FileInfo = New FileInfo(fileName)

            ' CreateText creates the file, or overwrites it if it already exists, and writes UTF-8
            ' text.
            sw = fi.CreateText()

            sw.WriteLine(xml)

            ' Close flushes the text on success. The Finally block then disposes the writer, which
            ' also covers a failure in CreateText or WriteLine.
            sw.Close()

        Finally
            If Not (sw Is Nothing) Then
                sw.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clears obj and exception first. A missing file, a read error or bad XML all end as False,
    ''' with the exception passed back.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteCamposExtras, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteCamposExtras) As Boolean

        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteCamposExtras

        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' FileMode.Open requires the file to exist, so a missing file throws here instead of
            ' being created.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()
            ' Parsing goes through the same Deserialize used for strings, so files and strings are
            ' read by the same rules.
            Return Deserialize(xml)
        Finally
            If Not (fs Is Nothing) Then
                fs.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' MemberwiseClone copies each field. Since every field holds a string, the copy and the
    ''' original share nothing that can change.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteCamposExtras

        Return CType(Me.MemberwiseClone(), ComprobanteCamposExtras)

    End Function
End Class

End Namespace
