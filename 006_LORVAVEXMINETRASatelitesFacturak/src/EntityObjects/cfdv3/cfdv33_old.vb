' Three data classes map their properties to XML attributes for XmlSerializer. They notify
' listeners through PropertyChanged whenever a setter stores a new value. Writing goes from
' SaveToFile to Serialize, which uses a per-class shared XmlSerializer created on first use to
' fill a MemoryStream that is then read back as text. Reading goes from LoadFromFile, which loads
' the whole file into one string, to Deserialize. Each Boolean overload wraps a throwing one and
' hands back any failure through a ByRef Exception. t_UbicacionFiscal and t_Ubicacion have
' identical members; t_InformacionAduanera holds two strings and a Date.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.ComponentModel

Namespace EntityObjects.cfdv3

''' <summary>
''' Holds ten optional string values, each written as an XML attribute in the namespace set by
''' XmlTypeAttribute. A property left Nothing is simply absent from the XML, because XmlSerializer
''' writes no attribute for a null string.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.4927"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_UbicacionFiscal
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Every backing field starts as Nothing, so a fresh instance serializes to an element with no
    ''' attributes until some setter runs.
    ''' </summary>
    Private calleField As String

    Private noExteriorField As String

    Private noInteriorField As String

    Private coloniaField As String

    Private localidadField As String

    Private referenciaField As String

    Private municipioField As String

    Private estadoField As String

    Private paisField As String

    Private codigoPostalField As String

    ''' <summary>
    ''' The attribute takes the property's own name, since XmlAttributeAttribute is given no
    ''' explicit name; renaming the property changes the XML it reads and writes.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property calle() As String
        Get
            Return Me.calleField
        End Get
        Set(ByVal value As String)
            ' The null test comes first because calling Equals on a Nothing field would throw
            ' NullReferenceException. When the field is Nothing, the value is stored and the event
            ' raised unconditionally, so even assigning Nothing to a Nothing field notifies.
            If Not Me.calleField Is Nothing Then
                ' String.Equals is an ordinal, case-sensitive test. With the field holding "12",
                ' setting "12" raises nothing. Setting "12 ", "A12" or Nothing counts as
                ' different, so the field is replaced and PropertyChanged fires.
                If Not Me.calleField.Equals(value) Then
                    Me.calleField = value
                    ' Notification follows the assignment, so a handler that reads the property
                    ' back sees the new value.
                    Me.OnPropertyChanged("calle")
                End If
            Else
                Me.calleField = value
                Me.OnPropertyChanged("calle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same store-then-notify rule as calle. The string passed to OnPropertyChanged must be spelled
    ''' exactly like the property, since it is the only way listeners learn which one changed.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noExterior() As String
        Get
            Return Me.noExteriorField
        End Get
        Set(ByVal value As String)
            ' A first assignment always notifies, whatever the value; later ones notify only when
            ' the text differs.
            If Not Me.noExteriorField Is Nothing Then
                If Not Me.noExteriorField.Equals(value) Then
                    Me.noExteriorField = value
                    Me.OnPropertyChanged("noExterior")
                End If
            Else
                Me.noExteriorField = value
                Me.OnPropertyChanged("noExterior")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noInterior() As String
        Get
            Return Me.noInteriorField
        End Get
        Set(ByVal value As String)
            If Not Me.noInteriorField Is Nothing Then
                If Not Me.noInteriorField.Equals(value) Then
                    Me.noInteriorField = value
                    Me.OnPropertyChanged("noInterior")
                End If
            Else
                Me.noInteriorField = value
                Me.OnPropertyChanged("noInterior")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every property here, it only stores what it is given: no trimming, length limit or
    ''' format check happens before the value reaches the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(ByVal value As String)
            If Not Me.coloniaField Is Nothing Then
                If Not Me.coloniaField.Equals(value) Then
                    Me.coloniaField = value
                    Me.OnPropertyChanged("colonia")
                End If
            Else
                Me.coloniaField = value
                Me.OnPropertyChanged("colonia")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(ByVal value As String)
            If Not Me.localidadField Is Nothing Then
                If Not Me.localidadField.Equals(value) Then
                    Me.localidadField = value
                    Me.OnPropertyChanged("localidad")
                End If
            Else
                Me.localidadField = value
                Me.OnPropertyChanged("localidad")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(ByVal value As String)
            ' Null-first ordering matters here as in every setter; swapping the two branches would
            ' make the first assignment after construction throw.
            If Not Me.referenciaField Is Nothing Then
                If Not Me.referenciaField.Equals(value) Then
                    Me.referenciaField = value
                    Me.OnPropertyChanged("referencia")
                End If
            Else
                Me.referenciaField = value
                Me.OnPropertyChanged("referencia")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(ByVal value As String)
            If Not Me.municipioField Is Nothing Then
                If Not Me.municipioField.Equals(value) Then
                    Me.municipioField = value
                    Me.OnPropertyChanged("municipio")
                End If
            Else
                Me.municipioField = value
                Me.OnPropertyChanged("municipio")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(ByVal value As String)
            If Not Me.estadoField Is Nothing Then
                If Not Me.estadoField.Equals(value) Then
                    Me.estadoField = value
                    Me.OnPropertyChanged("estado")
                End If
            Else
                Me.estadoField = value
                Me.OnPropertyChanged("estado")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other setters, the value is stored verbatim; any constraint on its content is left
    ''' to whatever consumes the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property pais() As String
        Get
            Return Me.paisField
        End Get
        Set(ByVal value As String)
            If Not Me.paisField Is Nothing Then
                If Not Me.paisField.Equals(value) Then
                    Me.paisField = value
                    Me.OnPropertyChanged("pais")
                End If
            Else
                Me.paisField = value
                Me.OnPropertyChanged("pais")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept as text rather than a number, so leading zeros survive a round trip: "01000" is written
    ''' and read back as "01000", not 1000.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property codigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(ByVal value As String)
            If Not Me.codigoPostalField Is Nothing Then
                If Not Me.codigoPostalField.Equals(value) Then
                    Me.codigoPostalField = value
                    Me.OnPropertyChanged("codigoPostal")
                End If
            Else
                Me.codigoPostalField = value
                Me.OnPropertyChanged("codigoPostal")
            End If
        End Set
    End Property
    
#Region "Serializar/Deserializar"
    ''' <summary>
    ''' Shared, so one serializer serves every instance of this class. Building an XmlSerializer
    ''' generates the type mapping, which is costly, so it is kept after first use. Each class
    ''' declares its own field, so the three serializers are separate.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Created lazily on the first access to Serializer, not when the class is loaded.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(t_UbicacionFiscal))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Returns the whole XML document as a string, including the declaration XmlSerializer writes
    ''' to a stream. Being Overridable, a subclass that replaces it also changes what SaveToFile
    ''' writes.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Dim xmlDoc As String
        Try
            ms = New MemoryStream
            ' Writing to a Stream lets XmlSerializer choose the encoding, UTF-8 by default. The
            ' StreamReader below decodes with UTF-8 unless a byte order mark says otherwise.
            Serializer.Serialize(ms, Me)
            ' Rewinds to the start, because writing left the position at the end and ReadToEnd
            ' would otherwise return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            xmlDoc = sr.ReadToEnd()
        Finally
            ' If Serialize throws, sr is still Nothing and only ms is disposed. Disposing a stream
            ' a second time is harmless, so disposing both in any case is fine.
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
        ' Reached only when the Try completes; any exception from serializing propagates with no
        ' string returned.
        Return xmlDoc
    End Function

    ''' <summary>
    ''' Non-throwing form. obj and exception are cleared before the attempt, so on failure the
    ''' caller gets False, Nothing and the caught exception; on success, True and a new instance.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_UbicacionFiscal, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Catches every exception type, malformed XML and an unexpected root element alike.
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Passes Nothing as the exception argument, so the error detail is dropped and only the
    ''' Boolean signals failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_UbicacionFiscal) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Throwing form that the other Deserialize overloads and LoadFromFile rely on. A Nothing xml
    ''' makes the StringReader constructor throw ArgumentNullException. Text whose root element does
    ''' not match this type's mapping makes XmlSerializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As t_UbicacionFiscal
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' XmlReader.Create parses the text from the StringReader. The serializer returns
            ' Object, and the cast succeeds because this serializer was built for this type.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), t_UbicacionFiscal)
        Finally
            ' The Finally block runs only after the return value has been computed, so the reader
            ' stays open for the whole parse.
            If Not stringReader Is Nothing Then stringReader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reports failure through the ByRef exception instead of throwing. Any error from serializing,
    ''' creating or writing the file yields False.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
                                           ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serialize runs before the file is opened, so an object that fails to serialize leaves an
    ''' existing file untouched.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)
            ' CreateText creates the file or truncates an existing one and writes UTF-8. The
            ' target folder must already exist, or DirectoryNotFoundException is thrown.
            streamWriter = xmlFile.CreateText()
            ' WriteLine appends a line break after the closing tag. LoadFromFile accepts it,
            ' because whitespace after the root element is legal XML.
            streamWriter.WriteLine(xmlString)
            ' Close flushes buffered text to disk. The Dispose in Finally matters only when an
            ' exception skipped this line.
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then streamWriter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the Deserialize wrapper: outputs are reset first, then the method returns
    ''' True with the loaded object or False with the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_UbicacionFiscal, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_UbicacionFiscal) As Boolean
        ' Error detail is discarded; only success or failure comes back.
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' Reads the file into one string before parsing. FileMode.Open requires the file to exist and
    ''' throws FileNotFoundException otherwise. The stream is opened read-only and shares read
    ''' access.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As t_UbicacionFiscal
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            ' Both streams are closed before Deserialize runs, so the file handle is released
            ' while the XML is parsed. The Finally disposals only matter when opening or reading
            ' throws.
            sr.Close()
            file.Close()

            ' A file written by SaveToFile round-trips here: its attributes come back as the same
            ' strings, and any property saved as Nothing comes back as Nothing.
            Return Deserialize(xmlString)

        Finally
            If Not file Is Nothing Then file.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy. Strings are immutable, so the copy's values change
    ''' independently. The PropertyChanged delegate is copied too, so handlers attached to the
    ''' original also receive the clone's notifications.
    ''' </summary>
    Public Overridable Function Clone() As t_UbicacionFiscal
        Return CType(Me.MemberwiseClone, t_UbicacionFiscal)
    End Function
#End Region

#Region "INotifyPropertyChanged implementation"
    ''' <summary>
    ''' The backing delegate stays Nothing until a handler subscribes.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Public and Overridable, so outside callers can raise a notification for any name, and a
    ''' subclass can intercept every setter's notification. RaiseEvent does nothing when no handler
    ''' is attached.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
#End Region

End Class

''' <summary>
''' Holds two string attributes and one Date. Date is a structure, so fecha is never Nothing and
''' always appears in the XML, even when it was never set.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.4927"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_InformacionAduanera
    Implements System.ComponentModel.INotifyPropertyChanged

    Private numeroField As String

    ''' <summary>
    ''' Starts at Date.MinValue, the value written for fecha if no setter ever runs.
    ''' </summary>
    Private fechaField As Date

    Private aduanaField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(ByVal value As String)
            ' Same null-first rule as the setters in t_UbicacionFiscal: the first assignment
            ' always notifies, later ones only when the ordinal text differs.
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

    ''' <summary>
    ''' DataType date makes XmlSerializer write only the calendar date, so a time of day is lost on
    ''' a round trip. A value set with 14:30 is written date-only and reads back at 00:00.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")> _
    Public Property fecha() As Date
        Get
            Return Me.fechaField
        End Get
        Set(ByVal value As Date)
            ' No null check is needed because Date is a value type. Equals compares the full value
            ' including the time, so setting the same day with another time still notifies.
            If Not Me.fechaField.Equals(value) Then
                Me.fechaField = value
                Me.OnPropertyChanged("fecha")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property aduana() As String
        Get
            Return Me.aduanaField
        End Get
        Set(ByVal value As String)
            ' The string setter pattern again; setting Nothing over a stored value counts as a
            ' change and notifies.
            If Not Me.aduanaField Is Nothing Then
                If Not Me.aduanaField.Equals(value) Then
                    Me.aduanaField = value
                    Me.OnPropertyChanged("aduana")
                End If
            Else
                Me.aduanaField = value
                Me.OnPropertyChanged("aduana")
            End If
        End Set
    End Property

#Region "Serializar/Deserializar"
    ''' <summary>
    ''' A separate shared serializer from the one in t_UbicacionFiscal, built for this type alone.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(t_InformacionAduanera))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same MemoryStream round trip as in t_UbicacionFiscal, with fecha appearing as a date-only
    ''' attribute.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Dim xmlDoc As String
        Try
            ms = New MemoryStream
            Serializer.Serialize(ms, Me)
            ' Without this rewind, the reader would start at the end of the written XML and return
            ' nothing.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            xmlDoc = sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
        Return xmlDoc
    End Function

    ''' <summary>
    ''' Clears both outputs first, so a failed parse never leaves a partly filled object behind.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_InformacionAduanera) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Besides the usual errors, fecha must hold a valid date text, or XmlSerializer throws
    ''' InvalidOperationException with the parsing error as its inner exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As t_InformacionAduanera
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), t_InformacionAduanera)
        Finally
            If Not stringReader Is Nothing Then stringReader.Dispose()
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, _
                                           ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializing before opening the file means an existing file is only truncated once the XML
    ''' text is ready.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then streamWriter.Dispose()
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_InformacionAduanera) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' Loads the whole file, closes it, then parses; a missing file throws FileNotFoundException
    ''' before any parsing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As t_InformacionAduanera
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
            If Not file Is Nothing Then file.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The Date is copied by value along with the string references and the PropertyChanged
    ''' delegate.
    ''' </summary>
    Public Overridable Function Clone() As t_InformacionAduanera
        Return CType(Me.MemberwiseClone, t_InformacionAduanera)
    End Function
#End Region

#Region "INotifyPropertyChanged implementation"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised by every setter after its field changes; it does nothing when no handler is attached.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
#End Region

End Class

''' <summary>
''' Same ten attributes and behavior as t_UbicacionFiscal, but a distinct type with its own
''' serializer. That serializer expects a root element named after this type, so XML saved from one
''' of the two classes is rejected by the other's Deserialize.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "2.0.50727.4927"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_Ubicacion
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' All fields begin as Nothing, so nothing is written until a setter assigns a value.
    ''' </summary>
    Private calleField As String

    Private noExteriorField As String

    Private noInteriorField As String

    Private coloniaField As String

    Private localidadField As String

    Private referenciaField As String

    Private municipioField As String

    Private estadoField As String

    Private paisField As String

    Private codigoPostalField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property calle() As String
        Get
            Return Me.calleField
        End Get
        Set(ByVal value As String)
            ' Checking for Nothing before Equals avoids a NullReferenceException on the first
            ' assignment, which therefore always notifies.
            If Not Me.calleField Is Nothing Then
                If Not Me.calleField.Equals(value) Then
                    Me.calleField = value
                    Me.OnPropertyChanged("calle")
                End If
            Else
                Me.calleField = value
                Me.OnPropertyChanged("calle")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noExterior() As String
        Get
            Return Me.noExteriorField
        End Get
        Set(ByVal value As String)
            If Not Me.noExteriorField Is Nothing Then
                If Not Me.noExteriorField.Equals(value) Then
                    Me.noExteriorField = value
                    Me.OnPropertyChanged("noExterior")
                End If
            Else
                Me.noExteriorField = value
                Me.OnPropertyChanged("noExterior")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property noInterior() As String
        Get
            Return Me.noInteriorField
        End Get
        Set(ByVal value As String)
            If Not Me.noInteriorField Is Nothing Then
                If Not Me.noInteriorField.Equals(value) Then
                    Me.noInteriorField = value
                    Me.OnPropertyChanged("noInterior")
                End If
            Else
                Me.noInteriorField = value
                Me.OnPropertyChanged("noInterior")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(ByVal value As String)
            If Not Me.coloniaField Is Nothing Then
                If Not Me.coloniaField.Equals(value) Then
                    Me.coloniaField = value
                    Me.OnPropertyChanged("colonia")
                End If
            Else
                Me.coloniaField = value
                Me.OnPropertyChanged("colonia")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(ByVal value As String)
            If Not Me.localidadField Is Nothing Then
                If Not Me.localidadField.Equals(value) Then
                    Me.localidadField = value
                    Me.OnPropertyChanged("localidad")
                End If
            Else
                Me.localidadField = value
                Me.OnPropertyChanged("localidad")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(ByVal value As String)
            If Not Me.referenciaField Is Nothing Then
                If Not Me.referenciaField.Equals(value) Then
                    Me.referenciaField = value
                    Me.OnPropertyChanged("referencia")
                End If
            Else
                Me.referenciaField = value
                Me.OnPropertyChanged("referencia")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(ByVal value As String)
            If Not Me.municipioField Is Nothing Then
                If Not Me.municipioField.Equals(value) Then
                    Me.municipioField = value
                    Me.OnPropertyChanged("municipio")
                End If
            Else
                Me.municipioField = value
                Me.OnPropertyChanged("municipio")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(ByVal value As String)
            If Not Me.estadoField Is Nothing Then
                If Not Me.estadoField.Equals(value) Then
                    Me.estadoField = value
                    Me.OnPropertyChanged("estado")
                End If
            Else
                Me.estadoField = value
                Me.OnPropertyChanged("estado")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property pais() As String
        Get
            Return Me.paisField
        End Get
        Set(ByVal value As String)
            If Not Me.paisField Is Nothing Then
                If Not Me.paisField.Equals(value) Then
                    Me.paisField = value
                    Me.OnPropertyChanged("pais")
                End If
            Else
                Me.paisField = value
                Me.OnPropertyChanged("pais")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as text, so leading zeros and any non-digit characters are preserved exactly as
    ''' given.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property codigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(ByVal value As String)
            If Not Me.codigoPostalField Is Nothing Then
                If Not Me.codigoPostalField.Equals(value) Then
                    Me.codigoPostalField = value
                    Me.OnPropertyChanged("codigoPostal")
                End If
            Else
                Me.codigoPostalField = value
                Me.OnPropertyChanged("codigoPostal")
            End If
        End Set
    End Property

#Region "Serializar/Deserializar"
    ''' <summary>
    ''' One lazily built serializer shared by all t_Ubicacion instances, separate from the other two
    ''' classes' serializers.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(t_Ubicacion))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Dim xmlDoc As String
        Try
            ms = New MemoryStream
            Serializer.Serialize(ms, Me)
            ' Rewinding is required so ReadToEnd sees the bytes just written.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            xmlDoc = sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
        Return xmlDoc
    End Function

    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, _
                                       ByRef obj As t_Ubicacion) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As t_Ubicacion
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            ' Throws InvalidOperationException when the XML's root does not match this type, for
            ' example when the XML was produced by t_UbicacionFiscal.
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), t_Ubicacion)
        Finally
            If Not stringReader Is Nothing Then stringReader.Dispose()
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, _
                                           ByRef exception As Exception) As Boolean
        exception = Nothing

        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()
            Dim xmlFile As FileInfo = New FileInfo(fileName)
            ' Overwrites any existing file at this path; the folder must already exist.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not streamWriter Is Nothing Then streamWriter.Dispose()
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, _
                                        ByRef obj As t_Ubicacion) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As t_Ubicacion
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            ' Closing here frees the file before parsing; the Finally block covers only failures
            ' while reading.
            file.Close()

            Return Deserialize(xmlString)

        Finally
            If Not file Is Nothing Then file.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function

    Public Overridable Function Clone() As t_Ubicacion
        ' Shallow copy: later setter calls on the clone notify the handlers that were attached to
        ' the original.
        Return CType(Me.MemberwiseClone, t_Ubicacion)
    End Function
#End Region

#Region "INotifyPropertyChanged implementation"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        ' Passes the property name from the setter; RaiseEvent skips the call when no handler is
        ' attached.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
#End Region

End Class
End Namespace
