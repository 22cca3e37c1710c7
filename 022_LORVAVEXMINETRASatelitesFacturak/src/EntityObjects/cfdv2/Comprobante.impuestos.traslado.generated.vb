' Models one transferred-tax entry as three XML attributes: impuesto, tasa and importe. It
' converts that entry to and from XML text or files with XmlSerializer. None of the attributes has
' a Specified flag, so each is always written, and tasa and importe appear as "0" when never set.
' The file methods wrap the string methods: SaveToFile serializes then writes, and LoadFromFile
' reads the whole file then deserializes. The ByRef overloads catch any exception and report it as
' False plus the caught exception. All calls share one serializer built on first use.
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
Public Class ComprobanteImpuestosTraslado

    ''' <summary>
    ''' The serializer writes this as the text of the impuesto attribute.
    ''' </summary>
    Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

    ''' <summary>
    ''' tasa is stored exactly as given. Nothing here scales it or checks its range.
    ''' </summary>
    Private tasaField As Decimal

    ''' <summary>
    ''' importe is independent of tasa. For example, tasa 16 with importe 0 serializes as written,
    ''' because no code here multiplies or compares them.
    ''' </summary>
    Private importeField As Decimal

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
        Get
            Return Me.impuestoField
        End Get
        Set(value As ComprobanteImpuestosTrasladoImpuesto)
            Me.impuestoField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property tasa() As Decimal
        Get
            Return Me.tasaField
        End Get
        Set(value As Decimal)
            ' Decimal values are written through XmlConvert with invariant formatting, so the
            ' decimal separator is always a dot.
            Me.tasaField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set(value As Decimal)
            Me.importeField = value
        End Set
    End Property

#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteImpuestosTraslado object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' All three attributes go into a single element in the memory stream. The Seek that
            ' follows is required, or ReadToEnd would start at the end and return an empty string.
            Serializer.Serialize(memoryStream, Me)
            memoryStream.Seek(0, SeekOrigin.Begin)
            xmlReader = New StreamReader(memoryStream)

            ' The Finally block disposes the reader and the stream whether the read succeeds or
            ' serialization throws.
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
    ''' Deserializes workflow markup into an ComprobanteImpuestosTraslado object
    ''' </summary>
    ''' <returns>ComprobanteImpuestosTraslado object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestosTraslado object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        ' obj is reset first, so after a False return it is Nothing and never a leftover from an
        ' earlier call.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            ' Parse errors, a Nothing argument and cast failures all arrive here as exceptions and
            ' are returned through the out parameter.
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As [Exception] = Nothing
        ' This overload supplies a local for the exception, which is then dropped.
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestosTraslado

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' XmlSerializer.Deserialize throws InvalidOperationException for malformed XML, an
            ' unexpected root element or attribute text that is not a valid decimal.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestosTraslado)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteImpuestosTraslado object into file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">out Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As [Exception]) As Boolean
        exception = Nothing

        Try
            ' This delegates to the throwing SaveToFile and converts any failure into False with
            ' the exception returned.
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
            ' Serializing before the file is created keeps an existing file intact when
            ' serialization fails.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

            ' CreateText overwrites any existing file and writes UTF-8. WriteLine ends the file
            ' with a line terminator.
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
    ''' Deserializes xml markup from file into an ComprobanteImpuestosTraslado object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestosTraslado object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As [Exception]) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestosTraslado
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' The file must already exist. FileMode.Open throws FileNotFoundException for a
            ' missing path.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            ' The reader and stream are closed before parsing, so the file is released before
            ' Deserialize runs.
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
                ' The serializer is constructed only on the first call and cached in the shared
                ' field, so later conversions avoid the cost of rebuilding it.
                sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTraslado))
            End If
            Return sSerializer
        End Get
    End Property

#End Region

End Class

End Namespace
