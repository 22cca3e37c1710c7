' Holds three values (numero, fecha, aduana) in a class that XmlSerializer maps to XML attributes,
' and reports each real change through PropertyChanged. Every setter goes through
' OnPropertyChanged. Every string or file round trip goes through the one shared Serializer, so
' what Serialize and SaveToFile write is what Deserialize and LoadFromFile read back. The Boolean
' overloads wrap the throwing ones and turn any exception into a False result plus an output
' exception.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web.Services.Protocols

Namespace EntityObjects.cfdv3
''' <summary>
''' The type is bound to the XML namespace given here, and each property below is written as an
''' attribute rather than a child element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_InformacionAduanera
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    Private numeroField As String

    Private fechaField As Date

    Private aduanaField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(ByVal value As String)
            ' When the stored value is Nothing, the test passes without calling Equals, so the
            ' first assignment always stores the value and raises PropertyChanged, even if the new
            ' value is also Nothing; after that, an equal string leaves the field and listeners
            ' untouched.
            If (Me.numeroField Is Nothing) OrElse (Me.numeroField.Equals(value) <> True) Then
                Me.numeroField = value
                Me.OnPropertyChanged("numero")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DataType date makes XmlSerializer write only the calendar day in yyyy-MM-dd form, so any
    ''' time of day set here is lost on a round trip.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")> _
    Public Property fecha() As Date
        Get
            Return Me.fechaField
        End Get
        Set(ByVal value As Date)
            ' Date is a value structure with no Nothing state; an unset field holds Date.MinValue,
            ' so assigning that same value raises no event.
            If (Me.fechaField.Equals(value) <> True) Then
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
            If (Me.aduanaField Is Nothing) OrElse (Me.aduanaField.Equals(value) <> True) Then
                Me.aduanaField = value
                Me.OnPropertyChanged("aduana")
            End If
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable so a subclass can hook every change; RaiseEvent does nothing when no handler is
    ''' attached.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal info As String)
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
            ' The serializer leaves the position at the end of what it wrote, so the stream must
            ' be rewound here or ReadToEnd would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)

            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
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
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
        ' Both outputs are reset first, so whenever the result is False the caller sees obj as
        ' Nothing and exception set.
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As t_InformacionAduanera) As Boolean
        Dim ex As Exception = Nothing
        ' The exception is discarded; only the Boolean tells the caller that the call failed.
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As t_InformacionAduanera
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            ' Throws on malformed XML or on a root element that does not match this type, and the
            ' exception reaches the caller.
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), t_InformacionAduanera)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Serializar a archivo"
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            ' Any failure in serializing, creating or writing the file is caught and handed back
            ' through exception.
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

            ' CreateText creates the file or overwrites an existing one, writing UTF-8 text.
            sw = fi.CreateText()
            ' WriteLine adds a line break after the XML, which the XML reader ignores when the
            ' file is loaded.
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Deserializar desde archivo"
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera, ByRef exception As Exception) As Boolean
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As t_InformacionAduanera) As Boolean
        Dim ex As Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As t_InformacionAduanera
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist; a missing file throws here before anything
            ' is read.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            ' The streams are already closed at this point, so the file is released before parsing
            ' starts.
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

    Overridable Function Clone() As t_InformacionAduanera
        ' MemberwiseClone copies fields shallowly. Strings and Date cannot be changed in place, so
        ' the copy's values are independent. The hidden PropertyChanged delegate field is copied
        ' too, so handlers attached to the original also hear changes made on the clone.
        Return CType(Me.MemberwiseClone, t_InformacionAduanera)
    End Function

    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use and kept for the life of the process, shared by every instance's
            ' Serialize, Deserialize and file methods.
            If (sSerializer Is Nothing) Then sSerializer = New XmlSerializer(GetType(t_InformacionAduanera))
            Return sSerializer
        End Get
    End Property

End Class
End Namespace
