Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Web.Services.Protocols

Namespace EntityObjects.cfdv3
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")> _
Public Class t_UbicacionFiscal
    Inherits Object
    Implements INotifyPropertyChanged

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

    <XmlAttributeAttribute()>
    Public Property calle() As String
        Get
            Return Me.calleField
        End Get
        Set(value As String)
            If (Me.calleField Is Nothing) OrElse (Me.calleField.Equals(value) <> True) Then
                Me.calleField = value
                Me.OnPropertyChanged("calle")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property noExterior() As String
        Get
            Return Me.noExteriorField
        End Get
        Set(value As String)
            If (Me.noExteriorField Is Nothing) OrElse (Me.noExteriorField.Equals(value) <> True) Then
                Me.noExteriorField = value
                Me.OnPropertyChanged("noExterior")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property noInterior() As String
        Get
            Return Me.noInteriorField
        End Get
        Set(value As String)
            If (Me.noInteriorField Is Nothing) OrElse (Me.noInteriorField.Equals(value) <> True) Then
                Me.noInteriorField = value
                Me.OnPropertyChanged("noInterior")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(value As String)
            If (Me.coloniaField Is Nothing) OrElse (Me.coloniaField.Equals(value) <> True) Then
                Me.coloniaField = value
                Me.OnPropertyChanged("colonia")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(value As String)
            If (Me.localidadField Is Nothing) OrElse (Me.localidadField.Equals(value) <> True) Then
                Me.localidadField = value
                Me.OnPropertyChanged("localidad")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(value As String)
            If (Me.referenciaField Is Nothing) OrElse (Me.referenciaField.Equals(value) <> True) Then
                Me.referenciaField = value
                Me.OnPropertyChanged("referencia")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(value As String)
            If (Me.municipioField Is Nothing) OrElse (Me.municipioField.Equals(value) <> True) Then
                Me.municipioField = value
                Me.OnPropertyChanged("municipio")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(value As String)
            If (Me.estadoField Is Nothing) OrElse (Me.estadoField.Equals(value) <> True) Then
                Me.estadoField = value
                Me.OnPropertyChanged("estado")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property pais() As String
        Get
            Return Me.paisField
        End Get
        Set(value As String)
            If (Me.paisField Is Nothing) OrElse (Me.paisField.Equals(value) <> True) Then
                Me.paisField = value
                Me.OnPropertyChanged("pais")
            End If
        End Set
    End Property

    <XmlAttributeAttribute()>
    Public Property codigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(value As String)
            If (Me.codigoPostalField Is Nothing) OrElse (Me.codigoPostalField.Equals(value) <> True) Then
                Me.codigoPostalField = value
                Me.OnPropertyChanged("codigoPostal")
            End If
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(info As String)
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
    Public Shared Function Deserialize(xml As String, ByRef obj As t_UbicacionFiscal, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(xml As String, ByRef obj As t_UbicacionFiscal) As Boolean
        Dim ex As Exception = Nothing
        Return Deserialize(xml, obj, ex)
    End Function

    Public Shared Function Deserialize(xml As String) As t_UbicacionFiscal
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(sr)), t_UbicacionFiscal)
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

#Region "Serializar a archivo"
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function
    Public Overridable Sub SaveToFile(fileName As String)
        Dim sw As StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()

            Dim fi As FileInfo = New FileInfo(fileName)

            sw = fi.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Sub
#End Region

#Region "Deserializar desde archivo"
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As t_UbicacionFiscal, ByRef exception As Exception) As Boolean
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
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As t_UbicacionFiscal) As Boolean
        Dim ex As Exception = Nothing
        Return LoadFromFile(fileName, obj, ex)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As t_UbicacionFiscal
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
            If fs IsNot Nothing Then fs.Dispose()
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function
#End Region

    Overridable Function Clone() As t_UbicacionFiscal
        Return CType(Me.MemberwiseClone(), t_UbicacionFiscal)
    End Function

    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then sSerializer = New XmlSerializer(GetType(t_UbicacionFiscal))
            Return sSerializer
        End Get
    End Property


End Class
End Namespace
