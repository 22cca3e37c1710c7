' Holds the free-form Addenda node of a comprobante as a list of raw XML elements and converts
' that node to and from XML text and files. Every conversion goes through one XmlSerializer for
' this type, created on first use and shared by all instances. Output flows from Serialize into
' SaveToFile, and input flows from LoadFromFile into Deserialize(String). Each Boolean overload
' wraps the throwing version: it clears its ByRef outputs first, then returns False with the
' caught exception instead of throwing. Replacing the Any list raises PropertyChanged so bound
' views can refresh.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3

    ''' <summary>
    ''' Nodo opcional para recibir las extensiones al presente formato que sean de emisión del contribuyente.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteAddenda
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Backing list for Any; it stays Nothing until the getter or setter first touches it.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' XmlAnyElement makes the serializer put every child element of this node into this list
        ''' as raw XmlElement objects, whatever their name, and write them back out in list order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                ' Lazy creation means readers never get Nothing, so callers can Add to Any
                ' directly; a new instance simply shows an empty list.
                If anyField Is Nothing Then
                    anyField = New List(Of System.Xml.XmlElement)()
                End If
                Return Me.anyField
            End Get
            Set(value As List(Of System.Xml.XmlElement))
                ' List(Of T) does not override Equals, so this is a reference check: assigning the
                ' same list instance raises nothing, while a different list with identical
                ' contents, or Nothing, replaces the field and raises PropertyChanged.
                If (Me.anyField Is Nothing = False) Then
                    If (Me.anyField.Equals(value) <> True) Then
                        Me.anyField = value
                        Me.OnPropertyChanged("Any")
                    End If
                Else
                    ' With no list yet, any assignment, including Nothing, is stored and reported.
                    anyField = value
                    OnPropertyChanged("Any")
                End If
            End Set
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Built on first access and then reused, so every instance and every Serialize or
        ''' Deserialize call shares one serializer.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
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
                ' The serializer leaves the stream positioned at its end; the rewind below is what
                ' lets ReadToEnd return the document instead of an empty string.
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
        ''' obj and exception are cleared first so the caller never sees values left from an earlier
        ''' call; on failure obj stays Nothing and the caught exception is handed back.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteAddenda) As Boolean
            ' Passing Nothing for the ByRef exception throws the captured error away, leaving only
            ' the Boolean result.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda
            Dim m As StringReader = Nothing
            Try
                m = New StringReader(xml)
                ' A Nothing string makes StringReader throw, and malformed or mismatched XML makes
                ' the serializer throw; the Boolean overloads turn either case into False.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(m)), ComprobanteAddenda)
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
                ' CreateText creates the file or truncates an existing one, and WriteLine appends
                ' a newline after the XML.
                s = f.CreateText()
                s.WriteLine(xml)
                s.Close()
            Finally
                If (Not s Is Nothing) Then s.Dispose()
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteAddenda) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
            Dim f As FileStream = Nothing
            Dim r As StreamReader = Nothing

            Try
                ' FileMode.Open makes a missing file throw instead of creating one; the whole file
                ' is read into memory and closed before parsing.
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

        Public Overridable Function Clone() As ComprobanteAddenda
            ' MemberwiseClone copies references only: the clone shares the same Any list and
            ' XmlElement objects, so adding to one list shows in the other, and the original's
            ' PropertyChanged handlers are copied along with the event field.
            Return CType(Me.MemberwiseClone(), ComprobanteAddenda)
        End Function
    End Class
End Namespace
