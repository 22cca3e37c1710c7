' Holds a CFDI 3.3 document as an object tree that XmlSerializer maps to and from XML. Nested
' classes become child elements and scalar properties become attributes of the root element.
' Serialize and SaveToFile write the tree out, and Deserialize and LoadFromFile rebuild it. All
' four share one XmlSerializer, built the first time it is asked for. An optional number is
' written only when its paired Specified flag is True.
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3_3
    ''' <summary>Root of a CFDI version 3.3 document.</summary>
    <Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"), XmlRoot([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
    Public Class Comprobante
        <XmlElement()>
        Public Property CfdiRelacionados As ComprobanteCfdiRelacionados
        <XmlElement()>
        Public Property Emisor As ComprobanteEmisor
        <XmlElement()>
        Public Property Receptor As ComprobanteReceptor
        ''' <summary>
        ''' Written as a Conceptos wrapper holding one Concepto element per item; because the
        ''' constructor creates the list, an object with no lines still writes an empty wrapper.
        ''' </summary>
        <XmlArray(), XmlArrayItem("Concepto", IsNullable:=False)>
        Public Property Conceptos As List(Of ComprobanteConcepto)
        <XmlElement()>
        Public Property Impuestos As ComprobanteImpuestos
        <XmlElement()>
        Public Property Complemento As ComprobanteComplemento
        <XmlElement()>
        Public Property Addenda As ComprobanteAddenda
        <XmlAttribute()>
        Public Property Version As String
        <XmlAttribute()>
        Public Property Serie As String
        <XmlAttribute()>
        Public Property Folio As String
        <XmlAttribute()>
        Public Property Fecha As Date
        <XmlAttribute()>
        Public Property Sello As String
        <XmlAttribute()>
        Public Property FormaPago As String
        <XmlAttribute()>
        Public Property NoCertificado As String
        <XmlAttribute()>
        Public Property Certificado As String
        <XmlAttribute()>
        Public Property CondicionesDePago As String
        <XmlAttribute()>
        Public Property SubTotal As Decimal
        <XmlAttribute()>
        Public Property Descuento As Decimal
        ''' <summary>
        ''' The caller sets this to True to emit Descuento, and XmlSerializer sets it when a read
        ''' document has the attribute; Descuento 10 with this flag False writes no Descuento
        ''' attribute at all.
        ''' </summary>
        <XmlIgnore()>
        Public Property DescuentoSpecified As Boolean
        <XmlAttribute()>
        Public Property Moneda As String
        <XmlAttribute()>
        Public Property TipoCambio As Decimal
        ''' <summary>
        ''' Same pairing for TipoCambio: while this stays False, the attribute is dropped whatever
        ''' value TipoCambio holds.
        ''' </summary>
        <XmlIgnore()>
        Public Property TipoCambioSpecified As Boolean
        <XmlAttribute()>
        Public Property Total As Decimal
        <XmlAttribute()>
        Public Property TipoDeComprobante As c_TipoDeComprobante
        <XmlAttribute()>
        Public Property MetodoPago As String
        <XmlAttribute()>
        Public Property LugarExpedicion As String
        <XmlAttribute()>
        Public Property Confirmacion As String

        Public Sub New()
            Conceptos = New List(Of ComprobanteConcepto)
        End Sub

        ''' <summary>
        ''' Cache behind the Serializer property; it is Shared, so every instance and every load or
        ''' save uses the same serializer.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(Comprobante))
                Return sSerializer
            End Get
        End Property

        ''' <summary>
        ''' Writing through a StringWriter makes the XML declaration name utf-16. The serializer is
        ''' bound to Comprobante, so passing it a derived instance it was not told about throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Overridable Function Serialize() As String
            Using sw As New IO.StringWriter()
                Serializer.Serialize(sw, Me)
                Return sw.ToString()
            End Using
        End Function

        ''' <summary>
        ''' Throws InvalidOperationException when the text is malformed or its root is not
        ''' Comprobante in the CFD 3 namespace.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As Comprobante
            Using sr As New IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), Comprobante)
            End Using
        End Function

        ''' <summary>
        ''' Goes through Serialize, so an override of it also shapes the file; an existing file at
        ''' fileName is overwritten.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            IO.File.WriteAllText(fileName, Serialize())
        End Sub

        ''' <summary>
        ''' Hands the stream straight to the serializer, so the file's byte-order mark or XML
        ''' declaration picks the encoding; a missing file throws FileNotFoundException from the
        ''' FileStream constructor.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Comprobante
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                Return CType(Serializer.Deserialize(fs), Comprobante)
            End Using
        End Function
    End Class
End Namespace
