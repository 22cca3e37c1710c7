' Models the root element of a CFDI 3.2 document in the cfd/3 namespace and converts it to and
' from XML, as a string or as a file, through one lazily created XmlSerializer. Emisor, Receptor,
' Conceptos, Impuestos, Complemento and Addenda nest as elements under the root, and the remaining
' properties are root attributes. descuento, FechaFolioFiscalOrig and MontoFolioFiscalOrig depend
' on their Specified flags, while the other value-type attributes always appear, zero included.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_2
    ''' <summary>Root of a CFDI version 3.2 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"), XmlRoot([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
    Public Class Comprobante
        <XmlElement()>
        Public Property Emisor As ComprobanteEmisor
        <XmlElement()>
        Public Property Receptor As ComprobanteReceptor
        <XmlArray(), XmlArrayItem("Concepto", IsNullable:=False)>
        Public Property Conceptos As List(Of ComprobanteConcepto)
        <XmlElement()>
        Public Property Impuestos As ComprobanteImpuestos
        ''' <summary>
        ''' Complemento and Addenda hold raw XML elements, so their content passes through without
        ''' typing.
        ''' </summary>
        <XmlElement()>
        Public Property Complemento As ComprobanteComplemento
        <XmlElement()>
        Public Property Addenda As ComprobanteAddenda
        <XmlAttribute()>
        Public Property version As String
        <XmlAttribute()>
        Public Property serie As String
        <XmlAttribute()>
        Public Property folio As String
        ''' <summary>
        ''' With no DataType, fecha is written as xs:dateTime and carries both date and time.
        ''' </summary>
        <XmlAttribute()>
        Public Property fecha As Date
        <XmlAttribute()>
        Public Property sello As String
        <XmlAttribute()>
        Public Property formaDePago As String
        <XmlAttribute()>
        Public Property noCertificado As String
        <XmlAttribute()>
        Public Property certificado As String
        <XmlAttribute()>
        Public Property condicionesDePago As String
        <XmlAttribute()>
        Public Property subTotal As Decimal
        <XmlAttribute()>
        Public Property descuento As Decimal
        ''' <summary>
        ''' Set this True for descuento to be written; deserializing XML that has the attribute sets
        ''' it True.
        ''' </summary>
        <XmlIgnore()>
        Public Property descuentoSpecified As Boolean
        <XmlAttribute()>
        Public Property motivoDescuento As String
        <XmlAttribute()>
        Public Property TipoCambio As String
        <XmlAttribute()>
        Public Property Moneda As String
        <XmlAttribute()>
        Public Property total As Decimal
        <XmlAttribute()>
        Public Property metodoDePago As String
        <XmlAttribute()>
        Public Property tipoDeComprobante As ComprobanteTipoDeComprobante
        <XmlAttribute()>
        Public Property LugarExpedicion As String
        <XmlAttribute()>
        Public Property NumCtaPago As String
        <XmlAttribute()>
        Public Property FolioFiscalOrig As String
        <XmlAttribute()>
        Public Property SerieFolioFiscalOrig As String
        <XmlAttribute()>
        Public Property FechaFolioFiscalOrig As Date
        <XmlIgnore()>
        Public Property FechaFolioFiscalOrigSpecified As Boolean
        <XmlAttribute()>
        Public Property MontoFolioFiscalOrig As Decimal
        <XmlIgnore()>
        Public Property MontoFolioFiscalOrigSpecified As Boolean

        ''' <summary>
        ''' Conceptos starts empty so lines can be added directly; an empty list still yields an
        ''' empty Conceptos element.
        ''' </summary>
        Public Sub New()
            Conceptos = New List(Of ComprobanteConcepto)
        End Sub

        Private Shared sSerializer As XmlSerializer
        ''' <summary>
        ''' Built lazily on first access and then kept for the life of the process, so the
        ''' serializer is not constructed again for each call.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(Comprobante))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Returns the whole document as text; a StringWriter reports UTF-16, which the XML
        ''' declaration then names.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Using sw As New IO.StringWriter()
                Serializer.Serialize(sw, Me)
                Return sw.ToString()
            End Using
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As Comprobante
            Using sr As New IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Comprobante)
            End Using
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            IO.File.WriteAllText(fileName, Serialize())
        End Sub

        ''' <summary>
        ''' Reads the file from a read-only stream; a missing file makes FileMode.Open throw
        ''' FileNotFoundException.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Comprobante
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                Return CType(Serializer.Deserialize(fs), Comprobante)
            End Using
        End Function
    End Class
End Namespace
