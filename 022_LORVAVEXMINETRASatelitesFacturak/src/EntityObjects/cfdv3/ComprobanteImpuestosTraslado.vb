' Holds one tax entry made of three XML attributes, a ComprobanteImpuestosTrasladoImpuesto value
' and two Decimals, and converts it to and from XML text and files. Each setter stores a value
' only when Equals says it differs, and then raises PropertyChanged with the property name. A
' single lazily built XmlSerializer for the type handles all conversions. Writing runs from
' Serialize into SaveToFile, and reading runs from LoadFromFile into Deserialize(String). The
' Boolean overloads report failure through a return value and a ByRef exception rather than
' throwing.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3

    ''' <summary>
    ''' Nodo para capturar un impuesto trasladado aplicable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosTraslado
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' The three fields start at their type defaults, so on a new instance, assigning a default
        ''' value, such as 0 to a Decimal, counts as no change and raises nothing.
        ''' </summary>
        Private impuestoField As ComprobanteImpuestosTrasladoImpuesto

        Private tasaField As Decimal

        Private importeField As Decimal

        ''' <summary>
        ''' XmlAttribute makes each of these properties an attribute of the element rather than a
        ''' child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property impuesto() As ComprobanteImpuestosTrasladoImpuesto
            Get
                Return Me.impuestoField
            End Get
            Set(value As ComprobanteImpuestosTrasladoImpuesto)
                ' Equals decides whether anything happens: an equal value leaves the field
                ' untouched and raises no event.
                If (Me.impuestoField.Equals(value) <> True) Then
                    Me.impuestoField = value
                    Me.OnPropertyChanged("impuesto")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property tasa() As Decimal
            Get
                Return Me.tasaField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals ignores scale, so with 16 stored, assigning 16.00 is treated as
                ' unchanged: the field keeps 16, no event fires, and the attribute is still
                ' written as 16.
                If (Me.tasaField.Equals(value) <> True) Then
                    Me.tasaField = value
                    Me.OnPropertyChanged("tasa")
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property importe() As Decimal
            Get
                Return Me.importeField
            End Get
            Set(value As Decimal)
                ' Same scale rule as the rate: with 100.5 stored, setting 100.50 is ignored, so
                ' the serialized text keeps 100.5.
                If (Me.importeField.Equals(value) <> True) Then
                    Me.importeField = value
                    Me.OnPropertyChanged("importe")
                End If
            End Set
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Created on first use and shared by every instance and call, so the serializer is built
        ''' once for this type.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteImpuestosTraslado))
                End If
                Return sSerializer
            End Get
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Overridable Sub OnPropertyChanged(ByVal info As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
        End Sub

        Public Overridable Function Serialize() As String
            Dim r As StreamReader = Nothing
            Dim m As MemoryStream = Nothing


            Try
                m = New MemoryStream()
                ' After writing, the stream sits at its end; rewinding is required, or ReadToEnd
                ' would return an empty string.
                Serializer.Serialize(m, Me)

                m.Seek(0, SeekOrigin.Begin)
                r = New StreamReader(m)

                Return r.ReadToEnd()
            Finally
                If (Not r Is Nothing) Then r.Dispose()
                If (Not m Is Nothing) Then m.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Clearing obj and exception first means that after a failure, obj is Nothing and
        ''' exception holds the error, never a leftover from an earlier call.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = Deserialize(xml)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            ' The error lands in the Nothing passed by reference and is lost, so the caller learns
            ' only success or failure.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosTraslado
            Dim m As StringReader = Nothing
            Try
                m = New StringReader(xml)
                ' Reading assigns the three properties through their setters; the text must be an
                ' element that this type's serializer accepts, or an exception is thrown.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(m)), ComprobanteImpuestosTraslado)
            Finally
                If (Not m Is Nothing) Then m.Dispose()
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
            exception = Nothing

            Try
                SaveToFile(fileName)
                Return True
            Catch e As Exception
                exception = e
            End Try
            Return False
        End Function

        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim s As StreamWriter = Nothing

            Try
                Dim xml As String = Me.Serialize()

                Dim f As FileInfo = New FileInfo(fileName)
                ' CreateText truncates an existing file or creates a new one, and the XML is
                ' followed by a newline.
                s = f.CreateText()
                s.WriteLine(xml)
                s.Close()
            Finally
                If (Not s Is Nothing) Then s.Dispose()
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado, ByRef exception As Exception) As Boolean
            exception = Nothing
            obj = Nothing
            Try
                obj = LoadFromFile(fileName)
                Return True
            Catch ex As Exception
                exception = ex
            End Try
            Return False
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosTraslado) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosTraslado
            Dim f As FileStream = Nothing
            Dim r As StreamReader = Nothing

            Try
                ' Opening with FileMode.Open fails on a missing file instead of creating it; the
                ' text is read whole and the file closed before parsing.
                f = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                r = New StreamReader(f)
                Dim xml As String = r.ReadToEnd()
                r.Close()
                f.Close()

                Return Deserialize(xml)
            Finally
                If (Not f Is Nothing) Then f.Dispose()
                If (Not r Is Nothing) Then r.Dispose()
            End Try
        End Function

        Public Overridable Function Clone() As ComprobanteImpuestosTraslado
            ' MemberwiseClone copies the three values, which fully separates the tax data, but the
            ' PropertyChanged delegate is copied too, so the original's handlers also hear the
            ' clone's changes.
            Return CType(Me.MemberwiseClone(), ComprobanteImpuestosTraslado)
        End Function
    End Class
End Namespace
