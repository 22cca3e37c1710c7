' Holds ten string values, calle through codigoPostal. XmlSerializer maps each value to an XML
' attribute, and each reports real changes through PropertyChanged. Setters compare, store and
' then notify through OnPropertyChanged. Serialize, SaveToFile, Deserialize and LoadFromFile all
' share one lazily built Serializer: the file methods read or write the whole XML text and hand it
' to the string methods. Each throwing method has Boolean overloads that catch every exception and
' return it through a ByRef argument.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web.Services.Protocols

Namespace EntityObjects.cfdv3
''' <summary>
''' Binds this type to the namespace given here for XML serialization, so incoming XML is expected
''' to use the same namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_Ubicacion
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' All ten backing fields start as Nothing, and XmlSerializer omits an attribute whose value is
    ''' Nothing, so unset values do not appear in the output.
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
            ' Example: with calleField Nothing, setting "" stores it and raises "calle"; setting
            ' "" again finds Equals true and raises nothing. The same check guards every setter
            ' below.
            If (Me.calleField Is Nothing) OrElse (Me.calleField.Equals(value) <> True) Then
                Me.calleField = value
                ' The name passed must match the property name exactly, because listeners use it
                ' to tell which value changed.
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
            If (Me.noExteriorField Is Nothing) OrElse (Me.noExteriorField.Equals(value) <> True) Then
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
            If (Me.noInteriorField Is Nothing) OrElse (Me.noInteriorField.Equals(value) <> True) Then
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
            ' String.Equals here is ordinal and case-sensitive, so changing "Centro" to "centro"
            ' counts as a change and raises the event.
            If (Me.coloniaField Is Nothing) OrElse (Me.coloniaField.Equals(value) <> True) Then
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
            If (Me.localidadField Is Nothing) OrElse (Me.localidadField.Equals(value) <> True) Then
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
            If (Me.referenciaField Is Nothing) OrElse (Me.referenciaField.Equals(value) <> True) Then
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
            If (Me.municipioField Is Nothing) OrElse (Me.municipioField.Equals(value) <> True) Then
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
            If (Me.estadoField Is Nothing) OrElse (Me.estadoField.Equals(value) <> True) Then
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
            If (Me.paisField Is Nothing) OrElse (Me.paisField.Equals(value) <> True) Then
                Me.paisField = value
                Me.OnPropertyChanged("pais")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property codigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(ByVal value As String)
            If (Me.codigoPostalField Is Nothing) OrElse (Me.codigoPostalField.Equals(value) <> True) Then
                Me.codigoPostalField = value
                Me.OnPropertyChanged("codigoPostal")
            End If
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        ' Handlers run synchronously, before the setter that triggered them returns.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

#Region "Serializar a cadena"
    ''' <summary>
    ''' Serializar objeto a una cadena
    ''' </summary>
    Overridable Function Serialize() As String
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try

            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Rewinding is required because the serializer leaves the position at the end; without
            ' it, ReadToEnd would yield an empty string.
            ms.Seek(0, SeekOrigin.Begin)

            sr = New StreamReader(ms)
            ' The result includes the XML declaration written by the serializer and can be passed
            ' straight to Deserialize.
            Return sr.ReadToEnd()
        Finally
            ' Disposing the reader also closes the memory stream; the second Dispose on ms is
            ' harmless because Dispose may be called more than once.
            If sr IsNot Nothing Then sr.Dispose()
            If ms IsNot Nothing Then ms.Dispose()
        End Try
    End Function
#End Region

#Region "Deserializar un objeto"
    ''' <summary>
    ''' Deserializa una cadena que fue serializada usando la función Serialize()
    ''' </summary>
    ''' <param name="xml">Cadena que se va a deserializar</param>
    ''' <param name="obj">Objeto de salida</param>
    ''' <param name="exception">La excepción que podría generarse durante la deserialización</param>
    ''' <returns>True si fue exitosa</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
        ' Outputs are cleared before the attempt, so a False result always leaves obj as Nothing.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_Ubicacion) As Boolean
        Dim ex As Exception = Nothing
        ' Callers of this overload learn only success or failure; the exception is dropped.
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As t_Ubicacion
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' Throws ArgumentNullException from StringReader when xml is Nothing, and throws when
            ' the XML is malformed or its root does not match this type.
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), t_Ubicacion)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Serializar a archivo"
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Exceptions from Serialize, from file creation or from writing are all caught and
            ' returned through exception.
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()

            Dim fi As FileInfo = New FileInfo(fileName)

            ' An existing file of the same name is overwritten without warning.
            sw = fi.CreateText()
            sw.WriteLine(xml)
            ' Close flushes the text to disk inside the Try, so the Dispose in Finally only
            ' matters when an earlier step threw.
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Deserializar desde archivo"
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            ' On any failure, obj stays Nothing and the exception is returned instead of thrown.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_Ubicacion) As Boolean
        Dim ex As Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As t_Ubicacion
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Opened read-only; a missing file throws FileNotFoundException, and a bad path throws
            ' before any reading.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            ' The whole file is read into memory first and parsed only after both streams are
            ' closed.
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            Return Deserialize(xml)
        Finally
            ' Both streams are already closed on the normal path, so the order of these Dispose
            ' calls only matters after an exception.
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

    Overridable Function Clone() As t_Ubicacion
        ' The copy shares the original's PropertyChanged subscribers, because the event's delegate
        ' field is copied along with the values.
        Return CType(Me.MemberwiseClone, t_Ubicacion)
    End Function

    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Building an XmlSerializer is costly, so one instance is created on first use and
            ' reused by every later call for this type.
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(t_Ubicacion))
            Return sSerializer
        End Get
    End Property

End Class
End Namespace
