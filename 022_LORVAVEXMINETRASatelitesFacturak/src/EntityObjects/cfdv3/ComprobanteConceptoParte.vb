' Defines three XML-bound data classes in the namespace declared by their XmlType attributes: one
' part of a concept line, the tax summary with its withholding and transfer lists, and a single
' withholding entry. Each class keeps its values in private fields behind properties whose setters
' raise PropertyChanged only when the new value differs. Every class repeats the same
' serialization block: a lazily built shared XmlSerializer backs Serialize and the string
' Deserialize, the file methods sit on top of those two, and the Boolean overloads wrap the
' throwing ones by catching any exception. Decimal amounts paired with a Specified flag reach the
' XML only while that flag is True.
Option Strict On
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3


    ''' <summary>
    ''' XML shape of one part within a concept: scalar data goes into attributes, customs entries
    ''' into child elements. DebuggerStepThrough makes the debugger step over every member here, so
    ''' breakpoints inside these setters or the serialization methods are skipped unless that
    ''' attribute is removed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
     System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteConceptoParte : Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Stays Nothing until the getter first reads it; the getter then substitutes an empty
        ''' list, so callers can Add without a null check.
        ''' </summary>
        Private informacionAduaneraField As List(Of t_InformacionAduanera)

        ''' <summary>
        ''' Has no matching Specified flag, so the serializer always writes the cantidad attribute,
        ''' even a zero as cantidad="0".
        ''' </summary>
        Private cantidadField As Decimal

        Private unidadField As String

        Private noIdentificacionField As String

        Private descripcionField As String

        ''' <summary>
        ''' Reaches the XML only while valorUnitarioFieldSpecified is True; a nonzero price with the
        ''' flag left False is dropped from the output without error.
        ''' </summary>
        Private valorUnitarioField As Decimal

        Private valorUnitarioFieldSpecified As Boolean

        Private importeField As Decimal

        Private importeFieldSpecified As Boolean

        ''' <summary>
        ''' XmlElement without a wrapper means each list item becomes its own InformacionAduanera
        ''' child directly under this element; an empty list writes no child at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")>
        Public Property InformacionAduanera() As List(Of t_InformacionAduanera)
            Get
                If Me.informacionAduaneraField Is Nothing Then Me.informacionAduaneraField = New List(Of t_InformacionAduanera)
                Return Me.informacionAduaneraField
            End Get
            Set
                ' While the current list is Nothing the event fires unconditionally, even when
                ' Nothing replaces Nothing. Otherwise List.Equals is reference equality, so
                ' assigning a different list with identical items still raises the event, while
                ' reassigning the same instance does not.
                If Me.informacionAduaneraField IsNot Nothing Then
                    If Not Me.informacionAduaneraField.Equals(value) Then
                        Me.informacionAduaneraField = value
                        Me.OnPropertyChanged("InformacionAduanera")
                    End If
                Else
                    Me.informacionAduaneraField = value
                    Me.OnPropertyChanged("InformacionAduanera")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An unnamed XmlAttribute takes the property name, so renaming cantidad also renames the
        ''' XML attribute and stops existing files from loading this value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property cantidad() As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set
                ' Decimal.Equals compares value, not scale: with 1.0 stored, assigning 1.00 counts
                ' as no change, no event fires and the stored 1.0 keeps its single decimal digit,
                ' which is also the text the serializer writes.
                If Not Me.cantidadField.Equals(value) Then
                    Me.cantidadField = value
                    Me.OnPropertyChanged("cantidad")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set
                ' String.Equals here is ordinal and case-sensitive, so "ABC" replaced by "abc"
                ' counts as a change; setting Nothing over a non-null string makes Equals return
                ' False and raises the event, and while the field is Nothing any assignment raises
                ' it.
                If Me.unidadField IsNot Nothing Then
                    If Not Me.unidadField.Equals(value) Then
                        Me.unidadField = value
                        Me.OnPropertyChanged("unidad")
                    End If
                Else
                    Me.unidadField = value
                    Me.OnPropertyChanged("unidad")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property noIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set
                ' An empty string differs from Nothing here; while the field is Nothing, as after
                ' construction, the serializer omits the noIdentificacion attribute entirely.
                If Me.noIdentificacionField IsNot Nothing Then
                    If Not Me.noIdentificacionField.Equals(value) Then
                        Me.noIdentificacionField = value
                        Me.OnPropertyChanged("noIdentificacion")
                    End If
                Else
                    Me.noIdentificacionField = value
                    Me.OnPropertyChanged("noIdentificacion")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                If Me.descripcionField IsNot Nothing Then
                    If Not Me.descripcionField.Equals(value) Then
                        Me.descripcionField = value
                        Me.OnPropertyChanged("descripcion")
                    End If
                Else
                    Me.descripcionField = value
                    Me.OnPropertyChanged("descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Because valorUnitarioSpecified exists, XmlSerializer consults it: setting valorUnitario
        ''' alone, say to 25.5, produces no valorUnitario attribute until valorUnitarioSpecified is
        ''' also set to True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property valorUnitario() As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set
                If Not Me.valorUnitarioField.Equals(value) Then
                    Me.valorUnitarioField = value
                    Me.OnPropertyChanged("valorUnitario")
                End If
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; the serializer still reads it by naming
        ''' convention, and on deserialization sets it to True when the valorUnitario attribute is
        ''' present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property valorUnitarioSpecified() As Boolean
            Get
                Return Me.valorUnitarioFieldSpecified
            End Get
            Set
                If Not Me.valorUnitarioFieldSpecified.Equals(value) Then
                    Me.valorUnitarioFieldSpecified = value
                    Me.OnPropertyChanged("valorUnitarioSpecified")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Paired with importeSpecified the same way as valorUnitario. Nothing here computes
        ''' importe from cantidad and valorUnitario; it holds whatever the caller assigns.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property importeSpecified() As Boolean
            Get
                Return Me.importeFieldSpecified
            End Get
            Set
                If Not Me.importeFieldSpecified.Equals(value) Then
                    Me.importeFieldSpecified = value
                    Me.OnPropertyChanged("importeSpecified")
                End If
            End Set
        End Property

#Region "Serializador"
        ''' <summary>
        ''' Shared per class, so each of the three classes builds its own serializer; it is built on
        ''' first use because constructing an XmlSerializer is costly, then reused by every
        ''' Serialize and Deserialize call.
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

        ''' <summary>
        ''' Each setter passes its property name as a string literal, so that literal must be kept
        ''' in step with the property name for bindings to update.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Public and Overridable so callers or subclasses can raise notifications themselves;
        ''' RaiseEvent does nothing when there are no subscribers. The list getters never call it,
        ''' so lazy creation of an empty list raises no event.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Convierte a cadena XML
        ''' </summary>
        Public Overridable Function Serialize() As String
            ' Writes into memory first and then reads the bytes back as text; StreamReader detects
            ' the encoding from the bytes the serializer wrote, and the returned string includes
            ' the XML declaration.
            Dim reader As StreamReader = Nothing
            Dim stream As MemoryStream = Nothing
            Try
                stream = New MemoryStream
                Serializer.Serialize(stream, Me)
                ' After Serialize the position sits at the end of the stream; without rewinding,
                ' ReadToEnd would return an empty string.
                stream.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(stream)
                Return reader.ReadToEnd
            Finally
                ' Disposing the reader also closes the memory stream, so the second Dispose is a
                ' repeat that MemoryStream tolerates.
                If reader IsNot Nothing Then reader.Dispose()
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Convierte de XML a objeto
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' Both ByRef values are cleared first so a failure leaves obj Nothing and exception
            ' holding the cause; every exception type is caught, including ArgumentNullException
            ' for a Nothing xml and InvalidOperationException for malformed or mismatched XML.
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
        ''' Discards the exception detail; callers learn only True or False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws instead of returning a flag, so callers of this overload must handle parse
        ''' failures themselves.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoParte
            Dim stream As StringReader = Nothing
            Try
                stream = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(stream)), ComprobanteConceptoParte)
            Finally
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Guarda a un archivo XML
        ''' </summary>
        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            ' Same catch-all pattern as Deserialize: failures from serialization, path validation
            ' or disk access all surface as False plus the exception.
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
                ' Serializing before opening the file means a serialization failure leaves any
                ' existing file untouched; CreateText would otherwise already have truncated it.
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                ' CreateText creates the file or overwrites an existing one and writes UTF-8;
                ' WriteLine adds a trailing newline after the XML, which the XML reader accepts as
                ' whitespace after the root when loading.
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                ' Close has already released the file on success; this Dispose covers the path
                ' where WriteLine threw before Close ran.
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Carga a un objeto desde un archivo XML
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte, ByRef exception As Exception) As Boolean
            ' Mirrors the Deserialize wrapper: obj is Nothing on failure, for example
            ' FileNotFoundException for a missing path or InvalidOperationException from parsing.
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoParte) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoParte
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                ' FileMode.Open requires the file to exist. The whole file is read into a string
                ' and both streams are closed before parsing, so a parse failure cannot keep the
                ' file locked.
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                ' Both streams are normally closed already; these Dispose calls cover an exception
                ' during opening or reading.
                If file IsNot Nothing Then file.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Crea un objeto clon a partir de este objeto
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteConceptoParte
            ' MemberwiseClone is shallow: once the InformacionAduanera list exists, clone and
            ' original share that one instance, so adding an item through either affects both. The
            ' PropertyChanged backing delegate is copied too, so handlers subscribed to the
            ' original also receive the clone's notifications.
            Return DirectCast(MemberwiseClone(), ComprobanteConceptoParte)
        End Function

#End Region
    End Class


    ''' <summary>
    ''' XML shape of the tax summary: two wrapped lists of child entries plus two optional total
    ''' attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
     System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestos : Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Replaced by an empty list on first read; since the serializer reads the property through
        ''' this getter, the list exists during serialization even if never set.
        ''' </summary>
        Private retencionesField As List(Of ComprobanteImpuestosRetencion)

        Private trasladosField As List(Of ComprobanteImpuestosTraslado)

        Private totalImpuestosRetenidosField As Decimal

        Private totalImpuestosRetenidosFieldSpecified As Boolean

        Private totalImpuestosTrasladadosField As Decimal

        Private totalImpuestosTrasladadosFieldSpecified As Boolean

        ''' <summary>
        ''' With no XmlArray name, the wrapper element takes the property name, holding one
        ''' Retencion child per entry. Because the getter never returns Nothing, an empty
        ''' Retenciones wrapper is written even when there are no entries; IsNullable False means no
        ''' xsi:nil placeholder is written for an entry that is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)>
        Public Property Retenciones() As List(Of ComprobanteImpuestosRetencion)
            Get
                If Me.retencionesField Is Nothing Then Me.retencionesField = New List(Of ComprobanteImpuestosRetencion)
                Return Me.retencionesField
            End Get
            Set
                ' Change detection follows the same reference-equality rule as
                ' InformacionAduanera, so replacing the list raises the event but adding to the
                ' existing list does not.
                If Me.retencionesField IsNot Nothing Then
                    If Not Me.retencionesField.Equals(value) Then
                        Me.retencionesField = value
                        Me.OnPropertyChanged("Retenciones")
                    End If
                Else
                    Me.retencionesField = value
                    Me.OnPropertyChanged("Retenciones")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper rule: a Traslados element containing one Traslado child per entry.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)>
        Public Property Traslados() As List(Of ComprobanteImpuestosTraslado)
            Get
                If Me.trasladosField Is Nothing Then Me.trasladosField = New List(Of ComprobanteImpuestosTraslado)
                Return Me.trasladosField
            End Get
            Set
                If Me.trasladosField IsNot Nothing Then
                    If Not Me.trasladosField.Equals(value) Then
                        Me.trasladosField = value
                        Me.OnPropertyChanged("Traslados")
                    End If
                Else
                    Me.trasladosField = value
                    Me.OnPropertyChanged("Traslados")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No code here sums the Retenciones amounts into this total; it holds whatever the caller
        ''' sets and is written only while totalImpuestosRetenidosSpecified is True. Example:
        ''' entries of 10 and 5 with the total left at 0 and the flag False produce no total
        ''' attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property totalImpuestosRetenidos() As Decimal
            Get
                Return Me.totalImpuestosRetenidosField
            End Get
            Set
                If Not Me.totalImpuestosRetenidosField.Equals(value) Then
                    Me.totalImpuestosRetenidosField = value
                    Me.OnPropertyChanged("totalImpuestosRetenidos")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting the total does not set this flag, so callers must set both; deserialization
        ''' turns it True when the attribute is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property totalImpuestosRetenidosSpecified() As Boolean
            Get
                Return Me.totalImpuestosRetenidosFieldSpecified
            End Get
            Set
                If Not Me.totalImpuestosRetenidosFieldSpecified.Equals(value) Then
                    Me.totalImpuestosRetenidosFieldSpecified = value
                    Me.OnPropertyChanged("totalImpuestosRetenidosSpecified")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Independent of the Traslados list contents and gated by
        ''' totalImpuestosTrasladadosSpecified in the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property totalImpuestosTrasladados() As Decimal
            Get
                Return Me.totalImpuestosTrasladadosField
            End Get
            Set
                If Not Me.totalImpuestosTrasladadosField.Equals(value) Then
                    Me.totalImpuestosTrasladadosField = value
                    Me.OnPropertyChanged("totalImpuestosTrasladados")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property totalImpuestosTrasladadosSpecified() As Boolean
            Get
                Return Me.totalImpuestosTrasladadosFieldSpecified
            End Get
            Set
                If Not Me.totalImpuestosTrasladadosFieldSpecified.Equals(value) Then
                    Me.totalImpuestosTrasladadosFieldSpecified = value
                    Me.OnPropertyChanged("totalImpuestosTrasladadosSpecified")
                End If
            End Set
        End Property

#Region "Serializador"
        ''' <summary>
        ''' The serializer built for this type also covers the Retencion and Traslado item types
        ''' reached through its lists, so serializing the summary writes every nested entry in one
        ''' pass.
        ''' </summary>
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestos))
                End If
                Return sSerializer
            End Get
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Convierte a cadena XML
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim stream As MemoryStream = Nothing
            Try
                stream = New MemoryStream
                Serializer.Serialize(stream, Me)
                stream.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(stream)
                Return reader.ReadToEnd
            Finally
                If reader IsNot Nothing Then reader.Dispose()
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Convierte de XML a objeto
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestos
            Dim stream As StringReader = Nothing
            Try
                stream = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(stream)), ComprobanteImpuestos)
            Finally
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Guarda a un archivo XML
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
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Carga a un objeto desde un archivo XML
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestos) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestos
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If file IsNot Nothing Then file.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Crea un objeto clon a partir de este objeto
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestos
            ' Shallow copy: Retenciones and Traslados are shared with the original once created,
            ' so editing either list through the clone changes the original's tax entries; only
            ' the Decimal totals and their flags are independent.
            Return DirectCast(MemberwiseClone(), ComprobanteImpuestos)
        End Function

#End Region
    End Class


    ''' <summary>
    ''' One withholding entry written as an element with impuesto and importe attributes; neither
    ''' has a Specified flag, so both are always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
     System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosRetencion : Implements System.ComponentModel.INotifyPropertyChanged

        Private impuestoField As ComprobanteImpuestosRetencionImpuesto

        Private importeField As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property impuesto() As ComprobanteImpuestosRetencionImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set
                ' Change detection relies on the Equals of the stored impuesto value; the event
                ' fires only when that call reports a difference.
                If Not Me.impuestoField.Equals(value) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged("impuesto")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set
                ' A zero here is still written as importe="0", unlike
                ' ComprobanteConceptoParte.importe, which depends on its Specified flag.
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

#Region "Serializador"
        Private Shared sSerializer As XmlSerializer
        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencion))
                End If
                Return sSerializer
            End Get
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Convierte a cadena XML
        ''' </summary>
        Public Overridable Function Serialize() As String
            Dim reader As StreamReader = Nothing
            Dim stream As MemoryStream = Nothing
            Try
                stream = New MemoryStream
                Serializer.Serialize(stream, Me)
                stream.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(stream)
                Return reader.ReadToEnd
            Finally
                If reader IsNot Nothing Then reader.Dispose()
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Convierte de XML a objeto
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As Exception = Nothing
            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' The root element must be the one this class's Serialize writes, named after the type
        ''' because no XmlRoot is declared; a Retencion element copied out of a ComprobanteImpuestos
        ''' document carries a different name and is rejected with InvalidOperationException.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencion
            Dim stream As StringReader = Nothing
            Try
                stream = New StringReader(xml)
                Return DirectCast(Serializer.Deserialize(XmlReader.Create(stream)), ComprobanteImpuestosRetencion)
            Finally
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Guarda a un archivo XML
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

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim streamWriter As StreamWriter = Nothing
            Try
                Dim xmlString As String = Serialize()
                Dim xmlFile As FileInfo = New FileInfo(fileName)
                streamWriter = xmlFile.CreateText
                streamWriter.WriteLine(xmlString)
                streamWriter.Close()
            Finally
                If streamWriter IsNot Nothing Then streamWriter.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Carga a un objeto desde un archivo XML
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion, ByRef exception As Exception) As Boolean
            ' Same contract as the other LoadFromFile wrappers: obj stays Nothing and exception
            ' holds the cause whenever reading or parsing fails.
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencion) As Boolean
            Dim exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencion
            Dim file As FileStream = Nothing
            Dim sr As StreamReader = Nothing
            Try
                file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(file)
                Dim xmlString As String = sr.ReadToEnd()
                sr.Close()
                file.Close()

                Return Deserialize(xmlString)
            Finally
                If file IsNot Nothing Then file.Dispose()
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Crea un objeto clon a partir de este objeto
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteImpuestosRetencion
            ' The importe Decimal is copied by value; as in the other classes, the clone also
            ' inherits the original's PropertyChanged subscribers.
            Return DirectCast(MemberwiseClone(), ComprobanteImpuestosRetencion)
        End Function

#End Region

    End Class

End Namespace
