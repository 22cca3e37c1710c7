Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3_3

  ''' <summary>
  ''' One part of a concept line. Every property maps to an attribute of this element, except
  ''' InformacionAduanera, which maps to repeated child elements.
  ''' </summary>
  <Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"), _
    DesignerCategoryAttribute("code"), _
    XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")> _
  Public Class ComprobanteConceptoParte

    ''' <summary>
    ''' Each list item becomes its own InformacionAduanera child, with no wrapper element. Because
    ''' this member has Order:=0, any element member added later must also have an Order, or the
    ''' XmlSerializer constructor throws.
    ''' </summary>
    Private informacionAduaneraField As List(Of ComprobanteConceptoParteInformacionAduanera)

    ''' <summary>
    ''' A String property left as Nothing omits its attribute from the output.
    ''' </summary>
    Private claveProdServField As String

    Private noIdentificacionField As String

    ''' <summary>
    ''' Cantidad has no Specified flag, so it is always written, even when left at 0. Decimals are
    ''' written in invariant culture and keep their scale: a value of 2.50 with scale 2 is written
    ''' as "2.50", and 2.5 as "2.5".
    ''' </summary>
    Private cantidadField As Decimal

    Private unidadField As String

    Private descripcionField As String

    Private valorUnitarioField As Decimal

    ''' <summary>
    ''' Specified pattern: XmlSerializer writes ValorUnitario only while ValorUnitarioSpecified is
    ''' True, and sets that flag to True when the attribute is read. Assigning ValorUnitario alone
    ''' leaves the flag False, and the value is left out of the output.
    ''' </summary>
    Private valorUnitarioFieldSpecified As Boolean

    Private importeField As Decimal

    ''' <summary>
    ''' Same pairing for Importe. ImporteSpecified must be True for Importe to be written, and it
    ''' becomes True only when the attribute is present on read.
    ''' </summary>
    Private importeFieldSpecified As Boolean

    Public Sub New()
      MyBase.New()
      ' Starts as an empty list rather than Nothing so parts can be added directly. An empty list
      ' writes no customs children.
      Me.informacionAduaneraField = New List(Of ComprobanteConceptoParteInformacionAduanera)()
    End Sub

    ''' <summary>
    ''' Nodo opcional para expresar la información aduanera de la parte o componente.
    ''' </summary>
    <XmlElement("InformacionAduanera", Order:=0)> _
    Public Property InformacionAduanera() As List(Of ComprobanteConceptoParteInformacionAduanera)
      Get
        Return Me.informacionAduaneraField
      End Get
      Set(value As List(Of ComprobanteConceptoParteInformacionAduanera))
        Me.informacionAduaneraField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo requerido para expresar la clave del producto correspondiente al [sub]bien o servicio amparado
    ''' por la presente parte o componente. Se debe registrar la clave de producto o servicio, de acuerdo con el 
    ''' catálogo catClaveProdServ publicado en el portal del SAT en internet. Para amparar productos que no cuentan 
    ''' con clave en el catálogo, en el atributo ClaveProdServ de manera Opcional se debe registrar alguna de las claves 
    ''' de uso genérico descritas en la Tabla 20.
    ''' </summary>
    <XmlAttribute()> _
    Public Property ClaveProdServ() As String
      Get
        Return Me.claveProdServField
      End Get
      Set(value As String)
        Me.claveProdServField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo opcional que sirve para expresar el número de serie, número de parte del bien o identificador del
    ''' [sub]bien o servicio amparado por la presente parte o componente.
    ''' El atributo puede ser omitido cuando en los conceptos al menos un concepto (campo NoIdentificacion) 
    ''' no ha sido relacionado.
    ''' El atributo es requerido cuando este se ha registrado en los conceptos.
    ''' </summary>
    <XmlAttribute()> _
    Public Property NoIdentificacion() As String
      Get
        Return Me.noIdentificacionField
      End Get
      Set(value As String)
        Me.noIdentificacionField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo requerido para expresar la cantidad de bienes o servicios amparados por la presente parte o componente.
    ''' Cuando los conceptos registren en la cantidad expresiones de fracciones, la suma de las cantidades expresados 
    ''' en las partes deberán sumar la unidad expresada
    ''' </summary>
    <XmlAttribute()> _
    Public Property Cantidad() As Decimal
      Get
        Return Me.cantidadField
      End Get
      Set(value As Decimal)
        Me.cantidadField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo opcional para precisar la unidad de medidada para describir la cantidad expresada en la parte o componente.
    ''' En caso de integrar el dato debe ser consistente con el tipo de dato que se registro en la clave ClaveProdServ.
    ''' En el caso de que la clave sea 01010101 (No existe en el catálogo) se expresaría como ServicioEsto significa que 
    ''' no aplica para tipo servicio, y el atributo Unidad es opcional, En caso de que la clave de ClaveProdServ 
    ''' corresponda con un bien se puede indicar la unidad de medida de acuerdo con el catálogo correspondiente, 
    ''' sin embargo el atributo aun es opcional.
    ''' </summary>
    <XmlAttribute()> _
    Public Property Unidad() As String
      Get
        Return Me.unidadField
      End Get
      Set(value As String)
        Me.unidadField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo requerido para expresar el orden a detalle de la cantidad de bienes con el mismo 
    ''' tipo de bien o servicio amparado por la presente parte o componente.
    ''' </summary>
    <XmlAttribute()> _
    Public Property Descripcion() As String
      Get
        Return Me.descripcionField
      End Get
      Set(value As String)
        Me.descripcionField = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo opcional para expresar el valor unitario de los bienes o servicio amparado por la presente parte o componente.
    ''' Este valor sin incluir impuestos. No se permiten valores negativos.
    ''' El atributo puede ser omitido cuando en los conceptos al menos un concepto (campo ValorUnitario) 
    ''' no ha sido relacionado.
    ''' </summary>
    <XmlAttribute()> _
    Public Property ValorUnitario() As Decimal
      Get
        Return Me.valorUnitarioField
      End Get
      Set(value As Decimal)
        Me.valorUnitarioField = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or Sets a value indicating whether the ValorUnitario property is specified.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ValorUnitarioSpecified() As Boolean
      Get
        Return Me.valorUnitarioFieldSpecified
      End Get
      Set(value As Boolean)
        Me.valorUnitarioFieldSpecified = value
      End Set
    End Property

    ''' <summary>
    ''' Atributo opcional para expresar el importe total de los conceptos relacionados al presente bien o servicio amparado 
    ''' por la presente parte o componente. Se debe calcular como la suma de los importes de los conceptos amparados.
    ''' Este importe sin incluir impuestos. No se permiten valores negativos
    ''' El atributo puede ser omitido cuando en los conceptos al menos un concepto (campo Importe) 
    ''' no ha sido relacionado. El atributo es requerido cuando este se ha registrado en los conceptos.
    ''' </summary>
    <XmlAttribute()> _
    Public Property Importe() As Decimal
      Get
        Return Me.importeField
      End Get
      Set(value As Decimal)
        Me.importeField = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or Sets a value indicating whether the Importe property is specified.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ImporteSpecified() As Boolean
      Get
        Return Me.importeFieldSpecified
      End Get
      Set(value As Boolean)
        Me.importeFieldSpecified = value
      End Set
    End Property

#Region "Serialize/Deserialize"

    ''' <summary>
    ''' Serializes current ComprobanteConceptoParte object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize(encoding As System.Text.Encoding) As String
      Dim sr As System.IO.StreamReader = Nothing
      Dim ms As System.IO.MemoryStream = Nothing
      Try
        ms = New System.IO.MemoryStream()
        Dim xws As XmlWriterSettings = New XmlWriterSettings()
        ' The encoding chosen here is the one named in the XML declaration of the returned text.
        xws.Encoding = encoding
        Dim writer As XmlWriter = XmlWriter.Create(ms, xws)
        ' Serialize flushes the writer before returning, which is what makes the stream complete
        ' here.
        Serializer.Serialize(writer, Me)
        ' Rewinding is needed, or ReadToEnd would return an empty string.
        ms.Seek(0, SeekOrigin.Begin)
        sr = New System.IO.StreamReader(ms, encoding)
        Return sr.ReadToEnd()
      Finally
        If sr IsNot Nothing Then sr.Dispose()
        If ms IsNot Nothing Then ms.Dispose()
      End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteConceptoParte object into an XML document
    ''' </summary>
    ''' <returns>string XML value</returns>
    Public Overridable Function Serialize() As String
      Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Deserializes workflow markup into an ComprobanteConceptoParte object
    ''' </summary>
    ''' <param name="xml">string workflow markup to deserialize</param>
    ''' <param name="obj">Output ComprobanteConceptoParte object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
      exception = Nothing
      ' Cleared up front, so on failure obj is Nothing and exception carries the error.
      obj = Nothing
      Try
        obj = ComprobanteConceptoParte.Deserialize(xml)
        Return True
      Catch ex As System.Exception
        exception = ex
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the error itself is lost.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
      Dim exception As System.Exception = Nothing
      Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(xml As String) As ComprobanteConceptoParte
      Dim sr As System.IO.StringReader = Nothing
      Try
        ' Nothing for xml throws ArgumentNullException. Malformed XML, or a root that is not this
        ' element, throws InvalidOperationException.
        sr = New System.IO.StringReader(xml)
        Return CType(Serializer.Deserialize(XmlReader.Create(sr)), ComprobanteConceptoParte)
      Finally
        If sr IsNot Nothing Then sr.Dispose()
      End Try
    End Function

    ''' <summary>
    ''' Serializes current ComprobanteConceptoParte object into a file
    ''' </summary>
    ''' <param name="fileName">full path of outupt xml file</param>
    ''' <param name="exception">output Exception value if failed</param>
    ''' <returns>true if can serialize and save into file; otherwise, false</returns>
    Public Overridable Function SaveToFile(fileName As String, encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
      ' Turns any exception from saving into a False result with the exception in the output
      ' argument.
      exception = Nothing
      Try
        SaveToFile(fileName, encoding)
        Return True
      Catch e As System.Exception
        exception = e
        Return False
      End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, ByRef exception As System.Exception) As Boolean
      Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
      SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    Public Overridable Sub SaveToFile(fileName As String, encoding As System.Text.Encoding)
      Dim sw As System.IO.StreamWriter = Nothing
      Try
        ' Serialized first, so a failure here happens before the file is created or overwritten.
        Dim xml As String = Serialize(encoding)
        ' The file is in the encoding that was passed and is overwritten, not appended to.
        sw = New System.IO.StreamWriter(fileName, False, encoding)
        sw.WriteLine(xml)
        sw.Close()
      Finally
        If sw IsNot Nothing Then sw.Dispose()
      End Try
    End Sub

    ''' <summary>
    ''' Deserializes xml markup from file into an ComprobanteConceptoParte object
    ''' </summary>
    ''' <param name="fileName">string xml file to load and deserialize</param>
    ''' <param name="obj">Output ComprobanteConceptoParte object</param>
    ''' <param name="exception">output Exception value if deserialize failed</param>
    ''' <returns>true if this XmlSerializer can deserialize the object; otherwise, false</returns>
    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
      exception = Nothing
      obj = Nothing
      Try
        obj = LoadFromFile(fileName, encoding)
        Return True
      Catch ex As System.Exception
        exception = ex
        Return False
      End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As System.Exception) As Boolean
      Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
      Dim exception As System.Exception = Nothing
      Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As ComprobanteConceptoParte
      Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    Public Shared Function LoadFromFile(fileName As String, encoding As System.Text.Encoding) As ComprobanteConceptoParte
      Dim fs As System.IO.FileStream = Nothing
      Dim sr As System.IO.StreamReader = Nothing
      Try
        ' A missing file throws FileNotFoundException. The file is opened for reading only.
        fs = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
        ' The encoding is used only when the file has no byte order mark.
        sr = New System.IO.StreamReader(fs, encoding)
        'just in case
        Dim xmlData As String = sr.ReadToEnd()
        ' All text is in memory before parsing, so the file is closed even if Deserialize throws.
        ' Disposing afterwards is harmless.
        sr.Close()
        fs.Close()

        Return Deserialize(xmlData)
      Finally
        If fs IsNot Nothing Then fs.Dispose()
        If sr IsNot Nothing Then sr.Dispose()
      End Try
    End Function

#End Region

#Region "Serializer"

    ''' <summary>
    ''' Cached so that all calls for this class share one serializer, created on first use.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer As XmlSerializer
      Get
        If sSerializer Is Nothing Then
          sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParte))
        End If
        Return sSerializer
      End Get
    End Property

#End Region

  End Class
End Namespace
