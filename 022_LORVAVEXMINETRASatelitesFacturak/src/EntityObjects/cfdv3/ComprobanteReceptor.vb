' Holds an rfc and a nombre attribute plus a nested Domicilio object, and converts that data to
' and from XML text and files through XmlSerializer. Each setter stores the new value and raises
' PropertyChanged, except when a non-Nothing stored value already equals it, so bound views
' refresh only on real changes. Every conversion goes through one shared serializer that is built
' on first use. SaveToFile calls Serialize and LoadFromFile calls Deserialize. The Boolean
' overloads wrap the throwing versions and hand back the caught exception instead of throwing.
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
	Public Class ComprobanteReceptor
  Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Stays Nothing until the Domicilio getter or setter fills it.
		''' </summary>
		Private domicilioField As t_Ubicacion

		Private rfcField As String

		Private nombreField As String

		Public Sub New()
    MyBase.New()
  End Sub

		''' <summary>
		''' Reading Domicilio never returns Nothing: the first read creates an empty t_Ubicacion and
		''' keeps it. Because XmlSerializer reads through this getter, it also sees an object here.
		''' </summary>
		Public Property Domicilio() As t_Ubicacion
			Get
				If Me.domicilioField Is Nothing Then
					domicilioField = New t_Ubicacion
				End If
				Return Me.domicilioField
			End Get
			Set(value As t_Ubicacion)
				' The Equals test only runs when something is already stored; from Nothing, any
				' assignment, even of Nothing itself, raises the event.
				If Me.domicilioField IsNot Nothing Then
					If Not Me.domicilioField.Equals(value) Then
						Me.domicilioField = value
						Me.OnPropertyChanged("Domicilio")
					End If
				Else
					Me.domicilioField = value
					Me.OnPropertyChanged("Domicilio")
				End If
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property rfc() As String
			Get
				Return Me.rfcField
			End Get
			Set(value As String)
				' Example: with "A" stored, setting "A" again is silent, while setting "B" or
				' Nothing fires "rfc". With Nothing stored, every assignment fires, Nothing to
				' Nothing included.
				If Not Me.rfcField Is Nothing Then
					If Not Me.rfcField.Equals(value) Then
						Me.rfcField = value
						Me.OnPropertyChanged("rfc")
					End If
				Else
					Me.rfcField = value
					Me.OnPropertyChanged("rfc")
				End If
			End Set
		End Property

		<System.Xml.Serialization.XmlAttributeAttribute()> _
		Public Property nombre() As String
			Get
				Return Me.nombreField
			End Get
			Set(value As String)
				If Not Me.nombreField Is Nothing Then
					If Not Me.nombreField.Equals(value) Then
						Me.nombreField = value
						Me.OnPropertyChanged("nombre")
					End If
				Else
					Me.nombreField = value
					Me.OnPropertyChanged("nombre")
				End If
			End Set
		End Property

    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Built once on first read, then reused by every Serialize and Deserialize call of this class.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If ComprobanteReceptor.sSerializer Is Nothing Then
                ComprobanteReceptor.sSerializer = New XmlSerializer(GetType(ComprobanteReceptor))
            End If
            Return ComprobanteReceptor.sSerializer
        End Get
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(ByVal info As String)
        ' With no subscribers RaiseEvent does nothing, so setters can call this unconditionally.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream
            ComprobanteReceptor.Serializer.Serialize(ms, Me)
            ' Serializing leaves the position at the end; without this rewind ReadToEnd would
            ' return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd
        Finally
            ' Disposing the reader also closes ms, so the second Dispose is a harmless repeat.
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Any failure, including a Nothing or malformed xml argument, leaves obj Nothing, stores the
    ''' exception and returns False rather than throwing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteReceptor) As Boolean
        Dim Exception As Exception = Nothing
        Return Deserialize(xml, obj, Exception)
    End Function

    ''' <summary>
    ''' Throws on bad input; malformed XML surfaces from the serializer as an
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ComprobanteReceptor

        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Return CType(ComprobanteReceptor.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ComprobanteReceptor)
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
            ' Serializing first means a serialization error throws before CreateText truncates an
            ' existing file.
            Dim xml As String = Serialize()
            Dim fi As New FileInfo(fileName)
            sw = fi.CreateText
            sw.WriteLine(xml)
            sw.Close
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try

    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteReceptor) As Boolean
        Dim Exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, Exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteReceptor

        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' FileMode.Open throws when the file doesn't exist; the Boolean overloads turn that
            ' into False.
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

    ''' <summary>
    ''' Shallow copy: both objects share one Domicilio instance. Because the event's delegate field
    ''' is copied too, the clone notifies the original's subscribers.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteReceptor
        Return CType(MyBase.MemberwiseClone(), ComprobanteReceptor)
    End Function

  End Class

End Namespace
