' Models one part line of an item as XML attributes plus a list of InformacionAduanera child
' elements, and converts it to and from XML text or files through XmlSerializer. Decimal and
' string values become attributes. valorUnitario and importe each have an ignored Boolean
' Specified flag that decides whether the attribute appears at all. The string and file methods
' chain the same way in every overload group: SaveToFile calls Serialize, and LoadFromFile reads
' text then calls Deserialize. A shared, lazily built serializer handles all of them.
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
Public Class ComprobanteConceptoParte

    ''' <summary>
    ''' Each item becomes its own InformacionAduanera child element, with no wrapper element around
    ''' the group.
    ''' </summary>
    Private informacionAduaneraField As List(Of t_InformacionAduanera)

    ''' <summary>
    ''' cantidad has no Specified flag, so it is always written, as "0" if never set.
    ''' </summary>
    Private cantidadField As Decimal

    ''' <summary>
    ''' String attributes left as Nothing are omitted from the output rather than written empty.
    ''' </summary>
    Private unidadField As String

    Private noIdentificacionField As String

    Private descripcionField As String

    Private valorUnitarioField As Decimal

    ''' <summary>
    ''' valorUnitarioSpecified follows the XmlSerializer Specified convention and decides whether
    ''' valorUnitario is emitted.
    ''' </summary>
    Private valorUnitarioFieldSpecified As Boolean

    Private importeField As Decimal

    ''' <summary>
    ''' This flag gates importe the same way valorUnitarioSpecified gates valorUnitario.
    ''' </summary>
    Private importeFieldSpecified As Boolean

    '''<remarks/>
    Public Sub New()
        MyBase.New()
        ' The list starts empty, so callers can Add customs entries without creating it. An empty
        ' list writes no InformacionAduanera elements.
        Me.informacionAduaneraField = New List(Of t_InformacionAduanera)()
    End Sub

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera", Order:=0)> _
    Public Property InformacionAduanera() As List(Of t_InformacionAduanera)
        Get
            ' The Order:=0 on the element mapping fixes the position of these elements. Attributes
            ' carry no order, so they do not affect it.
            Return Me.informacionAduaneraField
        End Get
        Set(value As List(Of t_InformacionAduanera))
            Me.informacionAduaneraField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property cantidad() As Decimal
        Get
            Return Me.cantidadField
        End Get
        Set(value As Decimal)
            Me.cantidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property unidad() As String
        Get
            Return Me.unidadField
        End Get
        Set(value As String)
            Me.unidadField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noIdentificacion() As String
        Get
            Return Me.noIdentificacionField
        End Get
        Set(value As String)
            Me.noIdentificacionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property descripcion() As String
        Get
            Return Me.descripcionField
        End Get
        Set(value As String)
            Me.descripcionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property valorUnitario() As Decimal
        Get
            Return Me.valorUnitarioField
        End Get
        Set(value As Decimal)
            ' Setting this value alone does not put it in the XML. For example, valorUnitario =
            ' 12.5 with valorUnitarioSpecified still False produces no valorUnitario attribute.
            Me.valorUnitarioField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property valorUnitarioSpecified() As Boolean
        Get
            Return Me.valorUnitarioFieldSpecified
        End Get
        Set(value As Boolean)
            ' When reading, the serializer sets this to True if the attribute was present and
            ' leaves it False otherwise. Code can therefore tell an absent value from an explicit
            ' 0.
            Me.valorUnitarioFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property importe() As Decimal
        Get
            Return Me.importeField
        End Get
        Set(value As Decimal)
            ' Nothing here computes importe from cantidad and valorUnitario. With cantidad 3 and
            ' valorUnitario 4, importe stays 0 and unwritten until a caller sets both importe and
            ' importeSpecified.
            Me.importeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property importeSpecified() As Boolean
        Get
            Return Me.importeFieldSpecified
        End Get
        Set(value As Boolean)
            Me.importeFieldSpecified = value
        End Set
    End Property

#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteConceptoParte object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' Decimal attributes are written through XmlConvert, so the separator is always a dot
            ' regardless of the machine's culture.
            Serializer.Serialize(memoryStream, Me)
            ' The stream must be rewound before reading, or ReadToEnd would return an empty
            ' string.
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
    ''' Deserializes workflow markup into an ComprobanteConceptoParte object
    ''' </summary>
    ''' <returns>ComprobanteConceptoParte object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteConceptoParte object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        ' This is cleared before the attempt, so a False result always comes with obj Nothing and
        ' the exception captured.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim exception As [Exception] = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteConceptoParte

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' The parse rejects non-numeric text in any decimal attribute with
            ' InvalidOperationException. The ByRef overloads turn that into False.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteConceptoParte)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteConceptoParte object into file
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
            ' The XML is built before the file is created, so a serialization failure does not
            ' overwrite an existing file.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

            ' CreateText truncates any existing file and writes UTF-8. WriteLine appends a line
            ' terminator after the XML.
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
    ''' Deserializes xml markup from file into an ComprobanteConceptoParte object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteConceptoParte object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As [Exception]) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoParte
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' A missing file throws FileNotFoundException here, before any XML is examined.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            ' The file has already been closed, so parsing works only on the in-memory string.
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
                ' The serializer is constructed once and kept in the shared field. Every later
                ' call reuses it and avoids the cost of rebuilding.
                sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParte))
            End If
            Return sSerializer
        End Get
    End Property

#End Region


End Class
End Namespace
