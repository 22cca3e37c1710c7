' Defines ComprobanteConcepto and the child types its Items list can hold, each an
' XML-serializable class with change notification and the same string and file conversion helpers.
' ComprobanteConcepto carries the cantidad, unidad, noIdentificacion, descripcion, valorUnitario
' and importe attributes. It also has a mixed Items list whose element names follow each entry's
' runtime type. ComprobanteConceptoComplementoConcepto keeps arbitrary child elements as raw
' XmlElement nodes, and ComprobanteConceptoCuentaPredial holds only a numero attribute. Every
' class builds its own shared XmlSerializer on first use, routes file saving and loading through
' Serialize and Deserialize, and offers Boolean overloads that return the caught exception instead
' of throwing.
Imports System.IO
Imports System.xml
Imports System.xml.Serialization
Imports System.ComponentModel

Namespace EntityObjects.cfdv3

	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
	 System.SerializableAttribute(), _
	 System.Diagnostics.DebuggerStepThroughAttribute(), _
	 System.ComponentModel.DesignerCategoryAttribute("code"), _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", AnonymousType:=True)> _
	Public Class ComprobanteConcepto
  Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Holds entries of several unrelated types, so it is typed as Object; the attributes on
		''' Items tell the serializer which types are allowed.
		''' </summary>
		Private itemsField As List(Of Object)

		Private cantidadField As Decimal

		Private unidadField As String

		Private noIdentificacionField As String

		Private descripcionField As String

		Private valorUnitarioField As Decimal

		Private importeField As Decimal

        ''' <summary>
        ''' Each entry is written under the element name of its runtime type, e.g. a
        ''' ComprobanteConceptoCuentaPredial becomes a CuentaPredial element; an entry of any other
        ''' type makes serialization throw. On reading, each such element is turned into its mapped
        ''' type and appended, in document order, to the list this getter returns.
        ''' </summary>
        <XmlElement("ComplementoConcepto", GetType(ComprobanteConceptoComplementoConcepto)), _
      XmlElement("CuentaPredial", GetType(ComprobanteConceptoCuentaPredial)), _
      XmlElement("InformacionAduanera", GetType(t_InformacionAduanera)), _
      XmlElement("Parte", GetType(ComprobanteConceptoParte))> _
        Public Property Items() As List(Of Object)
            Get
                ' Created lazily, so the list is never Nothing when read and callers can Add
                ' straight away.
                If Me.itemsField Is Nothing Then
                    itemsField = New System.Collections.Generic.List(Of Object)()
                End If
                Return Me.itemsField
            End Get
            Set(value As System.Collections.Generic.List(Of Object))
                If Me.itemsField IsNot Nothing Then
                    ' List Equals compares references: assigning the same list again is silent,
                    ' and Add or Remove on the list never raises PropertyChanged.
                    If Not Me.itemsField.Equals(value) Then
                        Me.itemsField = value
                        Me.OnPropertyChanged("Items")
                    End If
                Else
                    Me.itemsField = value
                    Me.OnPropertyChanged("Items")
                End If
            End Set
        End Property

        ''' <summary>
        ''' As a Decimal value type this attribute is always written; a new object serializes it as
        ''' cantidad="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property cantidad() As Decimal
            Get
                Return Me.cantidadField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals compares value, not scale: with 1.0 stored, assigning 1.00 is
                ' ignored, so 1.0 stays and is what gets serialized.
                If Not Me.cantidadField.Equals(value) Then
                    Me.cantidadField = value
                    Me.OnPropertyChanged("cantidad")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Left as Nothing, a String attribute is omitted from the XML, unlike the Decimal ones,
        ''' which always appear.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property unidad() As String
            Get
                Return Me.unidadField
            End Get
            Set(value As String)
                ' String Equals is ordinal and case-sensitive, so changing "abc" to "ABC" stores
                ' the new text and fires "unidad".
                If Not Me.unidadField Is Nothing Then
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

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property noIdentificacion() As String
            Get
                Return Me.noIdentificacionField
            End Get
            Set(value As String)
                ' Same rule as unidad: from Nothing any assignment fires the event, and afterwards
                ' only a differing value does.
                If Not Me.noIdentificacionField Is Nothing Then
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

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set(value As String)
                ' Setting descripcion to Nothing after a value compares unequal, fires the event
                ' and drops the attribute from the next serialization.
                If Not Me.descripcionField Is Nothing Then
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

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property valorUnitario() As Decimal
            Get
                Return Me.valorUnitarioField
            End Get
            Set(value As Decimal)
                ' Same value-based check as cantidad, so 10.5 and 10.50 count as equal here.
                If Not Me.valorUnitarioField.Equals(value) Then
                    Me.valorUnitarioField = value
                    Me.OnPropertyChanged("valorUnitario")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as assigned; nothing in this class derives it from cantidad and
        ''' valorUnitario. With cantidad 2 and valorUnitario 10.50, it stays 0 until set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                If Not Me.importeField.Equals(value) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New()
  End Sub

        Private Shared sSerializer As XmlSerializer

        ''' <summary>
        ''' Each class in this file keeps its own shared serializer; this one is created on the
        ''' first Serialize or Deserialize and reused afterwards.
        ''' </summary>
        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If ComprobanteConcepto.sSerializer Is Nothing Then
                    ComprobanteConcepto.sSerializer = New XmlSerializer(GetType(ComprobanteConcepto))
                End If
                Return ComprobanteConcepto.sSerializer
            End Get
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            ' Overridable, so a subclass can intercept every notification the setters send through
            ' here.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        ''' <summary>
        ''' Includes the Items list, so an entry of an unmapped type makes this throw rather than
        ''' return partial text.
        ''' </summary>
        Public Overridable Function Serialize() As String

            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing

            Try
                ms = New MemoryStream
                ComprobanteConcepto.Serializer.Serialize(ms, Me)
                ' Rewind before reading: the serializer left the position at the end of what it
                ' wrote.
                ms.Seek(0, SeekOrigin.Begin)
                sr = New StreamReader(ms)
                Return sr.ReadToEnd
            Finally
                If Not sr Is Nothing Then sr.Dispose()
                If Not ms Is Nothing Then ms.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Catches every exception from parsing, including a Nothing xml argument, leaving obj
        ''' Nothing and returning False.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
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
        ''' Exception details are dropped; only the Boolean reports success.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConcepto) As Boolean
            Dim Exception As Exception = Nothing
            Return Deserialize(xml, obj, Exception)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConcepto

            Dim sr As StringReader = Nothing

            Try
                sr = New StringReader(xml)
                ' Malformed XML or an unexpected root element surfaces from the serializer as an
                ' InvalidOperationException; the StringReader is disposed either way.
                Return CType(ComprobanteConcepto.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConcepto)
            Finally
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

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

            Dim sw As StreamWriter = Nothing

            Try
                ' Serializing before opening the file keeps an existing file intact if
                ' serialization throws.
                Dim xml As String = Serialize()
                Dim fi As New FileInfo(fileName)
                ' CreateText creates or overwrites the file; WriteLine adds a line break after the
                ' XML.
                sw = fi.CreateText
                sw.WriteLine(xml)
                sw.Close
            Finally
                If Not sw Is Nothing Then sw.Dispose()
            End Try

        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConcepto) As Boolean
            Dim Exception As Exception = Nothing
            Return LoadFromFile(fileName, obj, Exception)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConcepto

            Dim fs As FileStream = Nothing
            Dim sr As StreamReader = Nothing

            Try
                fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                Dim xml As String = sr.ReadToEnd()
                ' Closing both streams before parsing releases the file even when Deserialize then
                ' throws; the Dispose calls in Finally simply repeat the close.
                sr.Close()
                fs.Close()
                Return Deserialize(xml)
            Finally
                If Not fs Is Nothing Then fs.Dispose()
                If Not sr Is Nothing Then sr.Dispose()
            End Try

        End Function

        Public Overridable Function Clone() As ComprobanteConcepto
            ' Shallow copy: the clone and the original share one Items list, so an entry added to
            ' either shows up in both.
            Return CType(MyBase.MemberwiseClone(), ComprobanteConcepto)
        End Function

    End Class

	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
	 System.SerializableAttribute(), _
	 System.Diagnostics.DebuggerStepThroughAttribute(), _
	 System.ComponentModel.DesignerCategoryAttribute("code"), _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", AnonymousType:=True)> _
	Public Class ComprobanteConceptoComplementoConcepto
  Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Raw nodes from the XML, kept without any typed mapping.
		''' </summary>
		Private anyField As List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' XmlAnyElement gathers every child element, whatever its name or namespace, into this
        ''' list on reading. It writes the stored nodes back unchanged, so unknown content
        ''' round-trips.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()> _
		Public Property Any() As List(Of System.Xml.XmlElement)
			Get
				If Me.anyField Is Nothing Then
					anyField = New System.Collections.Generic.List(Of System.Xml.XmlElement)()
				End If
				Return Me.anyField
			End Get
			Set(value As System.Collections.Generic.List(Of System.Xml.XmlElement))
				' Assigning a different list fires "Any"; editing the current list in place does
				' not.
				If Me.anyField IsNot Nothing Then
					If Not Me.anyField.Equals(value) Then
						Me.anyField = value
						Me.OnPropertyChanged("Any")
					End If
				Else
					Me.anyField = value
					Me.OnPropertyChanged("Any")
				End If
			End Set
		End Property

		Public Sub New()
    MyBase.New()
  End Sub

		Private Shared sSerializer As XmlSerializer

		Private Shared ReadOnly Property Serializer() As XmlSerializer
			Get
				If ComprobanteConceptoComplementoConcepto.sSerializer Is Nothing Then
					ComprobanteConceptoComplementoConcepto.sSerializer = New XmlSerializer(GetType(ComprobanteConceptoComplementoConcepto))
				End If
				Return ComprobanteConceptoComplementoConcepto.sSerializer
			End Get
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Public Overridable Sub OnPropertyChanged(ByVal info As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
		End Sub

		Public Overridable Function Serialize() As String

			Dim sr As StreamReader = Nothing
			Dim ms As MemoryStream = Nothing

			Try
				ms = New MemoryStream
				' The XmlElement nodes in Any are written out as child elements of the serialized
				' root.
				ComprobanteConceptoComplementoConcepto.Serializer.Serialize(ms, Me)
				ms.Seek(0, SeekOrigin.Begin)
				sr = New StreamReader(ms)
				Return sr.ReadToEnd
			Finally
				If Not sr Is Nothing Then sr.Dispose()
				If Not ms Is Nothing Then ms.Dispose()
			End Try

		End Function

		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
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

		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
			Dim Exception As Exception = Nothing
			Return Deserialize(xml, obj, Exception)
		End Function

		Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoComplementoConcepto

			Dim sr As StringReader = Nothing

			Try
				sr = New StringReader(xml)
                Return CType(ComprobanteConceptoComplementoConcepto.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoComplementoConcepto)
			Finally
				If Not sr Is Nothing Then sr.Dispose()
			End Try

		End Function

		''' <summary>
		''' Returns False with the caught exception when the content can't be serialized or the file
		''' can't be written.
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

			Dim sw As StreamWriter = Nothing

			Try
				Dim xml As String = Serialize()
				Dim fi As New FileInfo(fileName)
				' Creates or overwrites the target; the text is the same string Serialize returns.
				sw = fi.CreateText
				sw.WriteLine(xml)
				sw.Close
			Finally
				If Not sw Is Nothing Then sw.Dispose()
			End Try

		End Sub

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto, ByRef exception As Exception) As Boolean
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

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoComplementoConcepto) As Boolean
			Dim Exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, Exception)
		End Function

		Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoComplementoConcepto

			Dim fs As FileStream = Nothing
			Dim sr As StreamReader = Nothing

			Try
				' Read access only; a missing file throws here, and the Boolean overloads report
				' it as False.
				fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(fs)
				Dim xml As String = sr.ReadToEnd()
				sr.Close()
				fs.Close()
				Return Deserialize(xml)
			Finally
				If Not fs Is Nothing Then fs.Dispose()
				If Not sr Is Nothing Then sr.Dispose()
			End Try

		End Function

		Public Overridable Function Clone() As ComprobanteConceptoComplementoConcepto
			' The copy shares the Any list and the XmlElement nodes in it, so changes to those
			' nodes affect both objects.
			Return CType(MyBase.MemberwiseClone(), ComprobanteConceptoComplementoConcepto)
		End Function

	End Class

	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
	 System.SerializableAttribute(), _
	 System.Diagnostics.DebuggerStepThroughAttribute(), _
	 System.ComponentModel.DesignerCategoryAttribute("code"), _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", AnonymousType:=True)> _
	Public Class ComprobanteConceptoCuentaPredial
  Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' The only data of this type; Nothing until assigned.
		''' </summary>
		Private numeroField As String

		Public Sub New()
    MyBase.New()
  End Sub

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property numero() As String
			Get
				Return Me.numeroField
			End Get
			Set(value As String)
				' Example: Nothing to "123" fires "numero", and "123" to "123" is silent. "123" to
				' Nothing fires again and removes the attribute from the output.
				If Not Me.numeroField Is Nothing Then
					If Not Me.numeroField.Equals(value) Then
						Me.numeroField = value
						Me.OnPropertyChanged("numero")
					End If
				Else
					Me.numeroField = value
					Me.OnPropertyChanged("numero")
				End If
			End Set
		End Property

		Private Shared sSerializer As XmlSerializer

		Private Shared ReadOnly Property Serializer() As XmlSerializer
			Get
				' A separate instance from the serializer ComprobanteConcepto builds, even though
				' that one also handles CuentaPredial entries inside Items.
				If ComprobanteConceptoCuentaPredial.sSerializer Is Nothing Then
					ComprobanteConceptoCuentaPredial.sSerializer = New XmlSerializer(GetType(ComprobanteConceptoCuentaPredial))
				End If
				Return ComprobanteConceptoCuentaPredial.sSerializer
			End Get
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Public Overridable Sub OnPropertyChanged(ByVal info As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
		End Sub

		Public Overridable Function Serialize() As String

			Dim sr As StreamReader = Nothing
			Dim ms As MemoryStream = Nothing

			Try
				ms = New MemoryStream
				ComprobanteConceptoCuentaPredial.Serializer.Serialize(ms, Me)
				' Rewind so the reader starts at the first written byte instead of the end.
				ms.Seek(0, SeekOrigin.Begin)
				sr = New StreamReader(ms)
				Return sr.ReadToEnd
			Finally
				If Not sr Is Nothing Then sr.Dispose()
				If Not ms Is Nothing Then ms.Dispose()
			End Try

		End Function

		''' <summary>
		''' Wraps the throwing Deserialize below; on failure obj is Nothing and exception holds the
		''' cause.
		''' </summary>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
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

		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
			Dim Exception As Exception = Nothing
			Return Deserialize(xml, obj, Exception)
		End Function

		Public Shared Function Deserialize(ByVal xml As String) As ComprobanteConceptoCuentaPredial

			Dim sr As StringReader = Nothing

			Try
				sr = New StringReader(xml)
				Return CType(ComprobanteConceptoCuentaPredial.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteConceptoCuentaPredial)
			Finally
				If Not sr Is Nothing Then sr.Dispose()
			End Try

		End Function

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

		''' <summary>
		''' Writes the same text Serialize returns, followed by a line break, into a new or
		''' overwritten file.
		''' </summary>
		Public Overridable Sub SaveToFile(ByVal fileName As String)

			Dim sw As StreamWriter = Nothing

			Try
				Dim xml As String = Serialize()
				Dim fi As New FileInfo(fileName)
				sw = fi.CreateText
				sw.WriteLine(xml)
				sw.Close
			Finally
				If Not sw Is Nothing Then sw.Dispose()
			End Try

		End Sub

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial, ByRef exception As Exception) As Boolean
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

		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteConceptoCuentaPredial) As Boolean
			Dim Exception As Exception = Nothing
			Return LoadFromFile(fileName, obj, Exception)
		End Function

		''' <summary>
		''' Reads the whole file as text first, detecting its encoding from any byte order mark, and
		''' then parses that string.
		''' </summary>
		Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteConceptoCuentaPredial

			Dim fs As FileStream = Nothing
			Dim sr As StreamReader = Nothing

			Try
				fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
				sr = New StreamReader(fs)
				Dim xml As String = sr.ReadToEnd()
				sr.Close()
				fs.Close()
				Return Deserialize(xml)
			Finally
				If Not fs Is Nothing Then fs.Dispose()
				If Not sr Is Nothing Then sr.Dispose()
			End Try

		End Function

		Public Overridable Function Clone() As ComprobanteConceptoCuentaPredial
			' Shallow copy; with only a String field, nothing mutable is shared, though the copy
			' still notifies the original's PropertyChanged subscribers.
			Return CType(MyBase.MemberwiseClone(), ComprobanteConceptoCuentaPredial)
		End Function

	End Class

End Namespace
