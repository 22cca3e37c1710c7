' Maps parts of a comprobante in the cfd/2 XML namespace onto plain .NET objects: concept parts
' with customs entries, a tax summary with withholding and transfer lines, and an open complement
' that holds arbitrary XML elements. Each class keeps its values in private fields exposed as
' properties whose attributes tell XmlSerializer whether to write an XML attribute, repeated
' elements, a wrapped array or raw nodes. Every class carries the same round-trip helpers.
' SaveToFile calls Serialize, and LoadFromFile reads the whole file and hands the text to
' Deserialize. Both paths go through one XmlSerializer per class, built on first use and then
' reused.
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv2

#Region "COMPROBANTE"

	''' <summary>
	''' Holds one part entry: a set of numeric and text XML attributes plus zero or more
	''' InformacionAduanera child elements. XmlSerializer reads and writes it as a type in the cfd/2
	''' namespace.
	''' </summary>
	<System.Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.6387"), _
	 System.ComponentModel.DesignerCategory("code"), _
	 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class ComprobanteConceptoParte

		''' <summary>
		''' The constructor starts this as an empty list, so callers can Add without a null check;
		''' each item becomes its own InformacionAduanera element.
		''' </summary>
		Private informacionAduaneraField As List(Of t_InformacionAduanera)
		Private cantidadField As Decimal
		Private unidadField As String
		Private noIdentificacionField As String
		Private descripcionField As String
		Private valorUnitarioField As Decimal
		''' <summary>
		''' Companion to valorUnitarioField. While it is False, which is its default, XmlSerializer
		''' leaves out the valorUnitario attribute, whatever value the decimal holds.
		''' </summary>
		Private valorUnitarioFieldSpecified As Boolean
		Private importeField As Decimal
		Private importeFieldSpecified As Boolean
		''' <summary>
		''' Shared by every instance of this class; the Serializer property fills it on first use,
		''' so the XmlSerializer for this type is built once and reused afterwards.
		''' </summary>
		Private Shared sSerializer As XmlSerializer

		''' <summary>
		''' XmlSerializer needs this public parameterless constructor to create instances while
		''' reading, so loaded objects also start with an empty customs list.
		''' </summary>
		Public Sub New()
			informacionAduaneraField = New List(Of t_InformacionAduanera)
		End Sub

		''' <summary>
		''' Order 0 puts this element first among the type's child elements. Without an XmlArray
		''' wrapper, items are written as direct siblings: two entries give two InformacionAduanera
		''' elements, and an empty list writes none.
		''' </summary>
		<XmlElement("InformacionAduanera", Order:=0)> _
		Public Property InformacionAduanera() As List(Of t_InformacionAduanera)
			Get
				Return informacionAduaneraField
			End Get
			Set(ByVal value As List(Of t_InformacionAduanera))
				informacionAduaneraField = value
			End Set
		End Property

		''' <summary>
		''' This property has no Specified companion, so cantidad is always written, even when zero,
		''' as cantidad="0".
		''' </summary>
		<XmlAttribute()> _
		Public Property cantidad() As Decimal
			Get
				Return cantidadField
			End Get
			Set(ByVal value As Decimal)
				cantidadField = value
			End Set
		End Property

		''' <summary>
		''' XmlSerializer omits a string attribute whose value is Nothing, so unidad,
		''' noIdentificacion and descripcion appear only once they are assigned.
		''' </summary>
		<XmlAttribute()> _
		Public Property unidad() As String
			Get
				Return unidadField
			End Get
			Set(ByVal value As String)
				unidadField = value
			End Set
		End Property

		<XmlAttribute()> _
		Public Property noIdentificacion() As String
			Get
				Return noIdentificacionField
			End Get
			Set(ByVal value As String)
				noIdentificacionField = value
			End Set
		End Property

		<XmlAttribute()> _
		Public Property descripcion() As String
			Get
				Return descripcionField
			End Get
			Set(ByVal value As String)
				descripcionField = value
			End Set
		End Property

		''' <summary>
		''' Setting only this value does not reach the XML. With valorUnitario = 12.5 and
		''' valorUnitarioSpecified left False, the output has no valorUnitario attribute; set both
		''' to get valorUnitario="12.5".
		''' </summary>
		<XmlAttribute()> _
		Public Property valorUnitario() As Decimal
			Get
				Return valorUnitarioField
			End Get
			Set(ByVal value As Decimal)
				valorUnitarioField = value
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer finds it by the name
		''' pattern of the member plus Specified, reads it when writing, and sets it to True when
		''' the attribute is present on load.
		''' </summary>
		<XmlIgnoreAttribute()> _
		Public Property valorUnitarioSpecified() As Boolean
			Get
				Return valorUnitarioFieldSpecified
			End Get
			Set(ByVal value As Boolean)
				valorUnitarioFieldSpecified = value
			End Set
		End Property

		<XmlAttribute()> _
		Public Property importe() As Decimal
			Get
				Return importeField
			End Get
			Set(ByVal value As Decimal)
				importeField = value
			End Set
		End Property

		<XmlIgnoreAttribute()> _
		Public Property importeSpecified() As Boolean
			Get
				Return importeFieldSpecified
			End Get
			Set(ByVal value As Boolean)
				importeFieldSpecified = value
			End Set
		End Property

#Region "Serialization"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Public Overridable Function Serialize() As String
			' Writes the object into an in-memory buffer and reads the buffer back as text, so the
			' result is the whole XML document for this object, root element included.
			Dim streamReader As StreamReader
			Dim memoryStream As MemoryStream
			memoryStream = Nothing
			streamReader = Nothing

			Try
				memoryStream = New MemoryStream()
				Serializer.Serialize(memoryStream, Me)
				' The rewind is required: after Serialize the position sits at the end of the
				' buffer, so ReadToEnd without it would return an empty string.
				memoryStream.Seek(0, SeekOrigin.Begin)
				streamReader = New StreamReader(memoryStream)
				Return streamReader.ReadToEnd()
			Finally

				' Disposing the reader also closes the memory stream it wraps. The second Dispose
				' on memoryStream then does nothing and only matters when the reader was never
				' created.
				If streamReader IsNot Nothing Then
					streamReader.Dispose()
				End If
				If memoryStream IsNot Nothing Then
					memoryStream.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string markup</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>True if this Serialize was successful; false otherwise.</returns>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
			' Both outputs are reset first, so a failed parse leaves obj as Nothing and exception
			' set, never a stale object from an earlier call.
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteConceptoParte.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		''' <summary>
		''' Overload for callers that only need success or failure; the exception detail is dropped.
		''' </summary>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteConceptoParte.Deserialize(xml, obj, exception)
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
			Dim stringReader As StringReader = Nothing
			Try
				' This overload throws on failure, and the Boolean overloads above wrap it. A
				' Nothing xml makes the StringReader constructor throw ArgumentNullException.
				stringReader = New StringReader(xml)
				' Once the serializer returns, the cast matches, because the serializer was built
				' for this exact type. A document that does not fit makes Deserialize throw
				' InvalidOperationException.
				Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteConceptoParte)
			Finally

				If stringReader IsNot Nothing Then
					stringReader.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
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

		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim streamWriter As StreamWriter = Nothing
			Try
				' Serialize runs before the file is opened, so a serialization error leaves any
				' existing file at fileName untouched.
				Dim xmlString As String = Serialize()
				Dim xmlFile As FileInfo = New FileInfo(fileName)
				' CreateText creates the file or truncates an existing one and writes UTF-8 text;
				' a missing directory makes it throw.
				streamWriter = xmlFile.CreateText()
				' WriteLine adds a line terminator after the document, so the file ends with a
				' newline that the string from Serialize does not contain.
				streamWriter.WriteLine(xmlString)
				' Close flushes the text. On success the Dispose in Finally adds nothing; it only
				' matters when an exception skipped this line.
				streamWriter.Close()
			Finally

				If streamWriter IsNot Nothing Then
					streamWriter.Dispose()
				End If
			End Try
		End Sub

		''' <summary>
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this Serialize loaded the file; otherwise, false.</returns>
		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
			' Same clear-then-try wrapper as Deserialize, here around the throwing LoadFromFile
			' below.
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteConceptoParte.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteConceptoParte.LoadFromFile(fileName, obj, exception)
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				' FileMode.Open requires the file to exist, so a missing path throws
				' FileNotFoundException, which the Boolean overloads report as False.
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				' The whole file is read into memory and both streams are closed before parsing,
				' so the file handle is already released while Deserialize runs.
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return ComprobanteConceptoParte.Deserialize(xmlString)
			Finally

				' These calls repeat the Close calls above on success; they release the handles
				' when reading failed before those lines ran.
				If file IsNot Nothing Then
					file.Dispose()
				End If

				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				' Built on first access and kept in sSerializer for every later call in this
				' class. If the type cannot be mapped, this construction throws
				' InvalidOperationException from whichever method touched it first.
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(ComprobanteConceptoParte))
				End If
				Return sSerializer
			End Get
		End Property
#End Region

	End Class

	''' <summary>
	''' Tax summary with two optional totals as attributes, plus Retenciones and Traslados wrapper
	''' elements that hold the individual lines.
	''' </summary>
	<System.Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.6387"), _
	 System.ComponentModel.DesignerCategory("code"), _
	 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class ComprobanteImpuestos

		Private retencionesField As List(Of ComprobanteImpuestosRetencion)
		Private trasladosField As List(Of ComprobanteImpuestosTraslado)
		Private totalImpuestosRetenidosField As Decimal
		Private totalImpuestosRetenidosFieldSpecified As Boolean
		Private totalImpuestosTrasladadosField As Decimal
		Private totalImpuestosTrasladadosFieldSpecified As Boolean
		Private Shared sSerializer As XmlSerializer

		''' <summary>
		''' Both lists start empty rather than Nothing. With a non-null list, XmlSerializer writes
		''' the wrapper element even when it has no items, so assign Nothing to leave a wrapper out.
		''' </summary>
		Public Sub New()
			trasladosField = New List(Of ComprobanteImpuestosTraslado)
			retencionesField = New List(Of ComprobanteImpuestosRetencion)
		End Sub

		''' <summary>
		''' Order 0 and Order 1 put Retenciones before Traslados in the output. XmlArrayItem names
		''' each child Retencion, so three withholdings become one Retenciones element with three
		''' Retencion children.
		''' </summary>
		<XmlArray(Order:=0)> _
		<XmlArrayItem("Retencion", IsNullable:=False)> _
		Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
			Get
				Return retencionesField
			End Get
			Set(ByVal value As List(Of ComprobanteImpuestosRetencion))
				retencionesField = value
			End Set
		End Property

		<XmlArray(Order:=1)> _
		<XmlArrayItem("Traslado", IsNullable:=False)> _
		Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
			Get
				Return trasladosField
			End Get
			Set(ByVal value As List(Of ComprobanteImpuestosTraslado))
				trasladosField = value
			End Set
		End Property

		''' <summary>
		''' The value is stored as given, and nothing in this class adds up the Retencion lines. A
		''' caller wanting 15.50 for lines of 10.00 and 5.50 must compute it and also set
		''' totalImpuestosRetenidosSpecified to True.
		''' </summary>
		<XmlAttribute()> _
		Public Property totalImpuestosRetenidos() As Decimal
			Get
				Return totalImpuestosRetenidosField
			End Get
			Set(ByVal value As Decimal)
				totalImpuestosRetenidosField = value
			End Set
		End Property

		<XmlIgnoreAttribute()> _
		Public Property totalImpuestosRetenidosSpecified() As Boolean
			Get
				Return totalImpuestosRetenidosFieldSpecified
			End Get
			Set(ByVal value As Boolean)
				totalImpuestosRetenidosFieldSpecified = value
			End Set
		End Property

		''' <summary>
		''' Same rule as the withheld total: unless totalImpuestosTrasladadosSpecified is True, this
		''' attribute is dropped from the output, even when it is non-zero.
		''' </summary>
		<XmlAttribute()> _
		Public Property totalImpuestosTrasladados() As Decimal
			Get
				Return totalImpuestosTrasladadosField
			End Get
			Set(ByVal value As Decimal)
				totalImpuestosTrasladadosField = value
			End Set
		End Property

		''' <summary>
		''' Reading a document that carries totalImpuestosTrasladados sets this flag to True, so a
		''' load-then-save round trip keeps the attribute.
		''' </summary>
		<XmlIgnoreAttribute()> _
		Public Property totalImpuestosTrasladadosSpecified() As Boolean
			Get
				Return totalImpuestosTrasladadosFieldSpecified
			End Get
			Set(ByVal value As Boolean)
				totalImpuestosTrasladadosFieldSpecified = value
			End Set
		End Property

#Region "Serialization"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Public Overridable Function Serialize() As String
			Dim streamReader As StreamReader
			Dim memoryStream As MemoryStream
			memoryStream = Nothing
			streamReader = Nothing

			Try
				memoryStream = New MemoryStream()
				' Uses the serializer built for ComprobanteImpuestos. The Retencion and Traslado
				' lines are written through it as nested content, not through their own classes'
				' Serialize methods.
				Serializer.Serialize(memoryStream, Me)
				memoryStream.Seek(0, SeekOrigin.Begin)
				streamReader = New StreamReader(memoryStream)
				Return streamReader.ReadToEnd()
			Finally

				If streamReader IsNot Nothing Then
					streamReader.Dispose()
				End If
				If memoryStream IsNot Nothing Then
					memoryStream.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string markup</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>True if this Serialize was successful; false otherwise.</returns>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				' Delegates to the throwing overload; obj stays Nothing when that overload throws.
				obj = ComprobanteImpuestos.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestos.Deserialize(xml, obj, exception)
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
			Dim stringReader As StringReader = Nothing
			Try
				stringReader = New StringReader(xml)
				Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteImpuestos)
			Finally

				If stringReader IsNot Nothing Then
					stringReader.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
		Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
			exception = Nothing

			Try
				' Returns False instead of throwing; the exception output holds the cause, such as
				' an access error on the target path.
				SaveToFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim streamWriter As StreamWriter = Nothing
			Try
				Dim xmlString As String = Serialize()
				Dim xmlFile As FileInfo = New FileInfo(fileName)
				' A file already at fileName is overwritten without warning.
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
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this Serialize loaded the file; otherwise, false.</returns>
		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteImpuestos.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestos.LoadFromFile(fileName, obj, exception)
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				' Same read-then-parse sequence as the concept part: open read-only, read
				' everything, close, then parse the text.
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return ComprobanteImpuestos.Deserialize(xmlString)
			Finally

				If file IsNot Nothing Then
					file.Dispose()
				End If

				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				' Each class keeps its own sSerializer, so the first use of each type pays its own
				' construction cost, and later calls of that type reuse it.
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
				End If
				Return sSerializer
			End Get
		End Property
#End Region

	End Class

	''' <summary>
	''' One withheld tax line with the tax kind and the amount. Both are attributes with no
	''' Specified flags, so both are always written.
	''' </summary>
	<System.Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.6387"), _
	 System.ComponentModel.DesignerCategory("code"), _
	 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class ComprobanteImpuestosRetencion

		Private impuestoField As ComprobanteImpuestosRetencionImpuesto
		Private importeField As Decimal
		Private Shared sSerializer As XmlSerializer

		<XmlAttribute()> _
		Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
			Get
				Return impuestoField
			End Get
			Set(ByVal value As ComprobanteImpuestosRetencionImpuesto)
				impuestoField = value
			End Set
		End Property

		''' <summary>
		''' Unlike the concept part's importe, this one has no Specified companion, so a zero amount
		''' is still written as importe="0".
		''' </summary>
		<XmlAttribute()> _
		Public Property importe() As Decimal
			Get
				Return importeField
			End Get
			Set(ByVal value As Decimal)
				importeField = value
			End Set
		End Property

#Region "Serialization"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Public Overridable Function Serialize() As String
			Dim streamReader As StreamReader
			Dim memoryStream As MemoryStream
			memoryStream = Nothing
			streamReader = Nothing

			Try
				memoryStream = New MemoryStream()
				' Used on its own, this writes the line as a standalone document rather than as a
				' child inside a Retenciones element.
				Serializer.Serialize(memoryStream, Me)
				memoryStream.Seek(0, SeekOrigin.Begin)
				streamReader = New StreamReader(memoryStream)
				Return streamReader.ReadToEnd()
			Finally

				If streamReader IsNot Nothing Then
					streamReader.Dispose()
				End If
				If memoryStream IsNot Nothing Then
					memoryStream.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string markup</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>True if this Serialize was successful; false otherwise.</returns>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteImpuestosRetencion.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestosRetencion.Deserialize(xml, obj, exception)
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
			Dim stringReader As StringReader = Nothing
			Try
				stringReader = New StringReader(xml)
				' Expects a document rooted at this type, as produced by Serialize above.
				Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteImpuestosRetencion)
			Finally

				If stringReader IsNot Nothing Then
					stringReader.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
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

		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim streamWriter As StreamWriter = Nothing
			Try
				Dim xmlString As String = Serialize()
				Dim xmlFile As FileInfo = New FileInfo(fileName)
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
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this Serialize loaded the file; otherwise, false.</returns>
		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				' Any file error or parse error ends here as False, with obj left Nothing.
				obj = ComprobanteImpuestosRetencion.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestosRetencion.LoadFromFile(fileName, obj, exception)
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return ComprobanteImpuestosRetencion.Deserialize(xmlString)
			Finally

				If file IsNot Nothing Then
					file.Dispose()
				End If

				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
				End If
				Return sSerializer
			End Get
		End Property
#End Region

	End Class

	''' <summary>
	''' One transferred tax line with kind, rate and amount, all written as attributes on every save
	''' because none has a Specified flag.
	''' </summary>
	<System.Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.6387"), _
	 System.ComponentModel.DesignerCategory("code"), _
	 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class ComprobanteImpuestosTraslado

		Private impuestoField As ComprobanteImpuestosTrasladoImpuesto
		Private tasaField As Decimal
		Private importeField As Decimal
		Private Shared sSerializer As XmlSerializer

		<XmlAttribute()> _
		Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
			Get
				Return impuestoField
			End Get
			Set(ByVal value As ComprobanteImpuestosTrasladoImpuesto)
				impuestoField = value
			End Set
		End Property

		''' <summary>
		''' tasa and importe are independent fields; nothing here computes one from the other or
		''' checks that they agree.
		''' </summary>
		<XmlAttribute()> _
		Public Property tasa() As Decimal
			Get
				Return tasaField
			End Get
			Set(ByVal value As Decimal)
				tasaField = value
			End Set
		End Property

		<XmlAttribute()> _
		Public Property importe() As Decimal
			Get
				Return importeField
			End Get
			Set(ByVal value As Decimal)
				importeField = value
			End Set
		End Property

#Region "Serialization"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Public Overridable Function Serialize() As String
			Dim streamReader As StreamReader
			Dim memoryStream As MemoryStream
			memoryStream = Nothing
			streamReader = Nothing

			Try
				memoryStream = New MemoryStream()
				' The enum-typed impuesto, tasa and importe all come out as attributes of the
				' single root element.
				Serializer.Serialize(memoryStream, Me)
				memoryStream.Seek(0, SeekOrigin.Begin)
				streamReader = New StreamReader(memoryStream)
				Return streamReader.ReadToEnd()
			Finally

				If streamReader IsNot Nothing Then
					streamReader.Dispose()
				End If
				If memoryStream IsNot Nothing Then
					memoryStream.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string markup</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>True if this Serialize was successful; false otherwise.</returns>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteImpuestosTraslado.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestosTraslado.Deserialize(xml, obj, exception)
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
			Dim stringReader As StringReader = Nothing
			Try
				stringReader = New StringReader(xml)
				' A missing attribute leaves the matching field at its default, zero for the
				' decimals, with no error.
				Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteImpuestosTraslado)
			Finally

				If stringReader IsNot Nothing Then
					stringReader.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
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

		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim streamWriter As StreamWriter = Nothing
			Try
				Dim xmlString As String = Serialize()
				Dim xmlFile As FileInfo = New FileInfo(fileName)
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
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this Serialize loaded the file; otherwise, false.</returns>
		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteImpuestosTraslado.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteImpuestosTraslado.LoadFromFile(fileName, obj, exception)
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				' FileAccess.Read is enough to open a read-only file. The StreamReader detects a
				' byte-order mark to choose the encoding and falls back to UTF-8.
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return ComprobanteImpuestosTraslado.Deserialize(xmlString)
			Finally

				If file IsNot Nothing Then
					file.Dispose()
				End If

				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If sSerializer Is Nothing Then
					sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosTraslado))
				End If
				Return sSerializer
			End Get
		End Property
#End Region

	End Class

	''' <summary>
	''' Open container whose content is whatever XML elements the document carries, kept as DOM
	''' nodes instead of typed objects.
	''' </summary>
	<System.Serializable(), _
	 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.6387"), _
	 System.ComponentModel.DesignerCategory("code"), _
	 XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")> _
	Public Class ComprobanteComplemento

		''' <summary>
		''' Starts empty from the constructor; each entry is a raw XmlElement node.
		''' </summary>
		Private anyField As List(Of System.Xml.XmlElement)
		Private Shared sSerializer As XmlSerializer

		Public Sub New()
			anyField = New List(Of System.Xml.XmlElement)
		End Sub

		''' <summary>
		''' XmlAnyElement without a name collects every child element on load, whatever its name or
		''' namespace, and writes each node back as-is on save, so unknown extensions survive a
		''' round trip.
		''' </summary>
		<XmlAnyElement(Order:=0)> _
		Public Property Any() As List(Of System.Xml.XmlElement)
			Get
				Return anyField
			End Get
			Set(ByVal value As List(Of System.Xml.XmlElement))
				anyField = value
			End Set
		End Property

#Region "Serialization"
		''' <summary>
		''' Serializes current EntityBase object into an XML document
		''' </summary>
		''' <returns>string XML value</returns>
		Public Overridable Function Serialize() As String
			Dim streamReader As StreamReader
			Dim memoryStream As MemoryStream
			memoryStream = Nothing
			streamReader = Nothing

			Try
				memoryStream = New MemoryStream()
				' The raw elements in Any are written inside the root element in list order.
				Serializer.Serialize(memoryStream, Me)
				memoryStream.Seek(0, SeekOrigin.Begin)
				streamReader = New StreamReader(memoryStream)
				Return streamReader.ReadToEnd()
			Finally

				If streamReader IsNot Nothing Then
					streamReader.Dispose()
				End If
				If memoryStream IsNot Nothing Then
					memoryStream.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Deserializes workflow markup into an EntityBase object
		''' </summary>
		''' <param name="xml">string markup</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>True if this Serialize was successful; false otherwise.</returns>
		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteComplemento.Deserialize(xml)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteComplemento.Deserialize(xml, obj, exception)
		End Function

		Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
			Dim stringReader As StringReader = Nothing
			Try
				stringReader = New StringReader(xml)
				' Children come back as XmlElement nodes in Any, in document order; an element
				' with no children yields an empty list.
				Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), ComprobanteComplemento)
			Finally

				If stringReader IsNot Nothing Then
					stringReader.Dispose()
				End If
			End Try
		End Function

		''' <summary>
		''' Serializes current EntityBase object into file
		''' </summary>
		''' <param name="fileName">full path of outupt xml file</param>
		''' <param name="exception">output Exception value if failed</param>
		''' <returns>true if can serialize and save into file; otherwise, false</returns>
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

		Public Overridable Sub SaveToFile(ByVal fileName As String)
			Dim streamWriter As StreamWriter = Nothing
			Try
				Dim xmlString As String = Serialize()
				Dim xmlFile As FileInfo = New FileInfo(fileName)
				streamWriter = xmlFile.CreateText()
				' The file receives the same text Serialize returns, including every captured
				' element, followed by a newline.
				streamWriter.WriteLine(xmlString)
				streamWriter.Close()
			Finally

				If streamWriter IsNot Nothing Then
					streamWriter.Dispose()
				End If
			End Try
		End Sub

		''' <summary>
		''' Deserializes xml markup from file into an EntityBase object
		''' </summary>
		''' <param name="fileName">string xml file to load and deserialize</param>
		''' <param name="obj">Output EntityBase object</param>
		''' <param name="exception">output Exception value if deserialize failed</param>
		''' <returns>true if this Serialize loaded the file; otherwise, false.</returns>
		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
			exception = Nothing
			obj = Nothing

			Try
				obj = ComprobanteComplemento.LoadFromFile(fileName)
				Return True
			Catch ex As Exception
				exception = ex
				Return False
			End Try
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
			Dim exception As Exception = Nothing
			Return ComprobanteComplemento.LoadFromFile(fileName, obj, exception)
		End Function

		Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
			Dim file As FileStream = Nothing
			Dim sr As StreamReader = Nothing
			Try
				file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(file)
				Dim xmlString As String = sr.ReadToEnd()
				sr.Close()
				file.Close()

				Return ComprobanteComplemento.Deserialize(xmlString)
			Finally

				If file IsNot Nothing Then
					file.Dispose()
				End If

				If sr IsNot Nothing Then
					sr.Dispose()
				End If
			End Try
		End Function

		Private Shared ReadOnly Property Serializer As XmlSerializer
			Get
				If sSerializer Is Nothing Then
					' This serializer is built for ComprobanteComplemento alone and is shared by
					' all of its instances.
					sSerializer = New XmlSerializer(GetType(ComprobanteComplemento))
				End If
				Return sSerializer
			End Get
		End Property
#End Region

	End Class

#End Region

End Namespace
