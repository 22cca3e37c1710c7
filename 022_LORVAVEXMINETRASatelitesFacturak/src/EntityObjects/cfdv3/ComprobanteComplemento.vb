' Holds the Complemento node of a comprobante as a list of raw XML elements and turns it into XML
' text or a file and back. A single XmlSerializer for this type is created on first use and shared
' by all instances and calls. Writing runs from Serialize into SaveToFile, and reading runs from
' LoadFromFile into Deserialize(String). The Boolean overloads call those methods and report
' failure through a return value and a ByRef exception instead of throwing. Replacing the element
' list raises PropertyChanged.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace EntityObjects.cfdv3

    ''' <summary>
    ''' Nodo opcional donde se incluye el complemento.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteComplemento
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Stays Nothing until Any is first read or assigned.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        ''' <summary>
        ''' Any child element of this node, with any name, lands in this list as an XmlElement on
        ''' reading and is written back in list order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                ' Created on demand so callers get an empty list rather than Nothing and can add
                ' elements straight away.
                If anyField Is Nothing Then
                    anyField = New List(Of System.Xml.XmlElement)()
                End If
                Return Me.anyField
            End Get
            Set(value As List(Of System.Xml.XmlElement))
                ' Equals on a List compares identity, so reassigning the current instance is
                ' silent, while any other list, even with the same elements, or Nothing is stored
                ' and announced.
                If (Me.anyField Is Nothing = False) Then
                    If (Me.anyField.Equals(value) <> True) Then
                        Me.anyField = value
                        Me.OnPropertyChanged("Any")
                    End If
                Else
                    ' The first assignment is always stored and reported, even when the value is
                    ' Nothing.
                    anyField = value
                    OnPropertyChanged("Any")
                End If
            End Set
        End Property

        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

        ''' <summary>
        ''' Lazily created and kept for the life of the type, so all serialization here shares one
        ''' instance.
        ''' </summary>
        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If (sSerializer Is Nothing) Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteComplemento))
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
                ' Writing leaves the stream position at the end; without the Seek to the start,
                ' ReadToEnd would read nothing.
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
        ''' Outputs are reset before the attempt, so on failure obj is Nothing and exception holds
        ''' what was thrown; on success exception stays Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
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

        Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteComplemento) As Boolean
            ' The Nothing passed as the ByRef exception argument receives the error and is then
            ' dropped, so only True or False reaches the caller.
            Return Deserialize(xml, obj, Nothing)
        End Function

        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteComplemento
            Dim m As StringReader = Nothing
            Try
                m = New StringReader(xml)
                ' The text must be a single element that this type's serializer accepts; anything
                ' else throws, as does a Nothing string through StringReader.
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(m)), ComprobanteComplemento)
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
                ' An existing file is overwritten from the start; a missing one is created.
                s = f.CreateText()
                s.WriteLine(xml)
                s.Close()
            Finally
                If (Not s Is Nothing) Then s.Dispose()
            End Try
        End Sub

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento, ByRef exception As Exception) As Boolean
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

        Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteComplemento) As Boolean
            Return LoadFromFile(fileName, obj, Nothing)
        End Function

        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteComplemento
            Dim f As FileStream = Nothing
            Dim r As StreamReader = Nothing

            Try
                ' Opening with FileMode.Open throws if the file does not exist; the content is
                ' fully read and the file closed before Deserialize runs.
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

        Public Overridable Function Clone() As ComprobanteComplemento
            ' The copy is shallow: both objects point to the same element list and the same
            ' PropertyChanged subscribers, so edits to the clone's Any list also change the
            ' original's.
            Return CType(Me.MemberwiseClone(), ComprobanteComplemento)
        End Function
    End Class
End Namespace
