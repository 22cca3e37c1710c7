' Represents a tax summary: a list of Retencion entries, a list of Traslado entries and two
' optional decimal totals, serialized with XmlSerializer. The lists are written inside Retenciones
' and Traslados wrapper elements, in that order. Each total is written only when its Specified
' flag is True. The totals are stored independently and are never derived from the list contents.
' The string, file and ByRef helpers share one lazily created serializer, and the ByRef forms
' report failure as False.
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
Public Class ComprobanteImpuestos

    ''' <summary>
    ''' The Retencion items, written inside a Retenciones wrapper element.
    ''' </summary>
    Private retencionesField As List(Of ComprobanteImpuestosRetencion)

    ''' <summary>
    ''' The Traslado items, written inside a Traslados wrapper element.
    ''' </summary>
    Private trasladosField As List(Of ComprobanteImpuestosTraslado)

    Private totalImpuestosRetenidosField As Decimal

    ''' <summary>
    ''' This flag controls whether totalImpuestosRetenidos is emitted, following the XmlSerializer
    ''' Specified convention.
    ''' </summary>
    Private totalImpuestosRetenidosFieldSpecified As Boolean

    Private totalImpuestosTrasladadosField As Decimal

    ''' <summary>
    ''' This flag plays the same role for totalImpuestosTrasladados.
    ''' </summary>
    Private totalImpuestosTrasladadosFieldSpecified As Boolean

    '''<remarks/>
    Public Sub New()
        MyBase.New()
        ' Both lists start empty rather than Nothing, so items can be added directly. The order of
        ' these two assignments has no effect.
        Me.trasladosField = New List(Of ComprobanteImpuestosTraslado)()
        Me.retencionesField = New List(Of ComprobanteImpuestosRetencion)()
    End Sub

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute(Order:=0), _
     System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=false)> _
    Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
        Get
            ' XmlArray with XmlArrayItem gives a wrapper element holding one Retencion element per
            ' item. A non-empty list writes that structure; a list set to Nothing writes no
            ' wrapper.
            Return Me.retencionesField
        End Get
        Set(value As List(Of ComprobanteImpuestosRetencion))
            Me.retencionesField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute(Order:=1), _
     System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=false)> _
    Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
        Get
            ' Order:=1 places the Traslados wrapper after Retenciones (Order:=0) in the output.
            ' Input with the two in the other order does not match this mapping.
            Return Me.trasladosField
        End Get
        Set(value As List(Of ComprobanteImpuestosTraslado))
            Me.trasladosField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property totalImpuestosRetenidos() As Decimal
        Get
            Return Me.totalImpuestosRetenidosField
        End Get
        Set(value As Decimal)
            ' This total is not computed from Retenciones. Two retenciones of 10 and 5 leave this
            ' at 0 and unwritten until a caller sets 15 and totalImpuestosRetenidosSpecified =
            ' True.
            Me.totalImpuestosRetenidosField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property totalImpuestosRetenidosSpecified() As Boolean
        Get
            Return Me.totalImpuestosRetenidosFieldSpecified
        End Get
        Set(value As Boolean)
            ' On read, the serializer sets this to True only when the attribute was present. A 0
            ' value can therefore be told apart from a missing one.
            Me.totalImpuestosRetenidosFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property totalImpuestosTrasladados() As Decimal
        Get
            Return Me.totalImpuestosTrasladadosField
        End Get
        Set(value As Decimal)
            ' Like the retained total, this is independent of the Traslados list and must be kept
            ' in step by the caller.
            Me.totalImpuestosTrasladadosField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property totalImpuestosTrasladadosSpecified() As Boolean
        Get
            Return Me.totalImpuestosTrasladadosFieldSpecified
        End Get
        Set(value As Boolean)
            Me.totalImpuestosTrasladadosFieldSpecified = value
        End Set
    End Property

#Region "Serializer"

    ''' <summary>
    ''' Serializes current ComprobanteImpuestos object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
        Dim xmlReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream()
            ' The whole object graph, including every Retencion and Traslado item, is written in
            ' one call. The position is then reset so it can be read back.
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
    ''' Deserializes workflow markup into an ComprobanteImpuestos object
    ''' </summary>
    ''' <returns>ComprobanteImpuestos object</returns>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestos object</param>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As [Exception]) As Boolean
        exception = Nothing
        ' obj is cleared first, so a False result never leaves a partially built object behind.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As [Exception]
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
        Dim exception As [Exception] = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteImpuestos

        Dim xmlReader As StringReader = Nothing

        Try
            xmlReader = New StringReader(xml)

            ' Parsing builds the nested Retencion and Traslado objects too. A bad value in any of
            ' them fails the whole call.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(xmlReader)), ComprobanteImpuestos)
        Finally
            If xmlReader IsNot Nothing Then
                xmlReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteImpuestos object into file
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
            ' Serialize runs before the file is opened, so an error in it leaves the existing file
            ' intact.
            Dim xmlString As String = Serialize()
            Dim xmlFile As New FileInfo(fileName)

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
    ''' Deserializes xml markup from file into an ComprobanteImpuestos object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="exception">out Exception value if deserialize failed</param>
    ''' <param name="obj">Output ComprobanteImpuestos object</param>
    ''' <returns>true if can deserialize; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As [Exception]) As Boolean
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

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
        Dim exception As [Exception] = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteImpuestos
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' This throws immediately if the path does not exist. The ByRef overloads convert that
            ' into a False result.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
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
                ' The serializer is built once for this class and its nested item types, then
                ' shared by every later call.
                sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
            End If
            Return sSerializer
        End Get
    End Property

#End Region

End Class


End Namespace
