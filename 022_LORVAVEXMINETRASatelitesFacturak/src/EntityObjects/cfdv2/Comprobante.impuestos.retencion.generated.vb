' Models one retained-tax entry as two XML attributes, impuesto and importe, and converts it to
' and from XML text or files with XmlSerializer. Neither attribute has a Specified flag, so both
' are always written. SaveToFile serializes to a string then writes it; LoadFromFile reads a whole
' file then deserializes it. The ByRef overloads catch every exception and report it through a
' False result and an out parameter. A single XmlSerializer, created on first use and kept in a
' shared field, serves all conversions.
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
Public Class ComprobanteImpuestosRetencion

    ''' <summary>
    ''' This holds the value written as the impuesto attribute. The serializer converts it to and
    ''' from attribute text.
    ''' </summary>
    Private impuestoField As ComprobanteImpuestosRetencionImpuesto

    ''' <summary>
    ''' There is no companion Specified flag, so importe is always present in the output, as "0" if
    ''' never assigned.
    ''' </summary>
    Private importeField As Decimal

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
        Get
            Return Me.impuestoField
        End Get
        Set(value As ComprobanteImpuestosRetencionImpuesto)
            ' The setter stores the value as given, with no validation, so any value the type
            ' allows is accepted.
            Me.impuestoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set(value As Decimal)
            ' No rounding or range check is applied. The decimal is written exactly as stored,
            ' using invariant formatting.
            Me.importeField = value
        End Set
    End Property


#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteImpuestosRetencion object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' The serializer writes into memory. The following Seek rewinds to the start so
            ' ReadToEnd returns the whole document rather than nothing.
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
    ''' Deserializes workflow markup into an ComprobanteImpuestosRetencion object
    ''' </summary>
    ''' <returns>ComprobanteImpuestosRetencion object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestosRetencion object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        ' Clearing obj first guarantees a caller sees Nothing alongside a False result.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            ' Every exception type lands here, including a Nothing xml argument and malformed or
            ' non-numeric attribute text.
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
        ' This overload discards the exception and keeps only the success flag.
        Dim exception As [Exception] = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestosRetencion

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' The text is read through XmlReader.Create. The serializer's Object result is cast to
            ' ComprobanteImpuestosRetencion. A root element other than the one this type maps to
            ' raises InvalidOperationException.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestosRetencion)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteImpuestosRetencion object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">out Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As [Exception]) As Boolean
        exception = Nothing

        Try
            ' The throwing overload does the work. This wrapper only translates its exceptions
            ' into a False return.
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
            ' Building the XML first means the file is opened only once the text exists, so a
            ' serialization error does not truncate it.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

            ' CreateText replaces any existing file and writes UTF-8. WriteLine adds a line break
            ' after the XML.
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
    ''' Deserializes xml markup from file into an ComprobanteImpuestosRetencion object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestosRetencion object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As [Exception]) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestosRetencion
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' Opening with FileMode.Open throws if the file does not exist rather than creating
            ' it.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            ' The file is closed before parsing starts, so no handle stays open during
            ' Deserialize.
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
                ' This is created only when the field is still Nothing. Every later access reuses
                ' the same serializer and avoids the cost of building one.
                sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
            End If
            Return sSerializer
        End Get
    End Property

#End Region

End Class
End Namespace
