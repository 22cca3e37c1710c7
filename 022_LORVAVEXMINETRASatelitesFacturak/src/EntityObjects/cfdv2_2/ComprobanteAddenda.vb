' Maps the addenda part of a comprobante document to a list of arbitrary XML elements, and
' converts that object to and from XML text and files. Every conversion goes through one lazily
' built shared XmlSerializer. Serialize turns the object into a string, SaveToFile writes that
' string to disk, and LoadFromFile reads a file's text and hands it to Deserialize. Each Boolean
' overload wraps a throwing one, catching any exception and reporting it through a ByRef
' parameter.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdv2_2
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.sat.gob.mx/cfd/2")> _
    Public Class ComprobanteAddenda
        Inherits Object

        ''' <summary>
        ''' Holds every child element of the addenda; it starts as an empty list, so Any is non-null
        ''' until a caller assigns Nothing.
        ''' </summary>
        Private anyField As List(Of System.Xml.XmlElement)

        Public Sub New()
            MyBase.New()
            Me.anyField = New List(Of System.Xml.XmlElement)
        End Sub

        ''' <summary>
        ''' XmlAnyElement makes the serializer collect every child element it reads here, whatever
        ''' its name or namespace, and write them back as they are; the setter has no check, so
        ''' after Nothing is assigned Any returns Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()> _
        Public Property Any() As List(Of System.Xml.XmlElement)
            Get
                Return Me.anyField
            End Get
            Set(ByVal value As List(Of System.Xml.XmlElement))
                Me.anyField = value
            End Set
        End Property

#Region " Serialize/Deserialize "

        ''' <summary>
        ''' Built on the first read of Serializer and then reused by every later conversion in this
        ''' class, across all instances.
        ''' </summary>
        Private Shared sSerializer As Xml.Serialization.XmlSerializer

        Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then
                    sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ComprobanteAddenda))
                End If
                Return sSerializer
            End Get
        End Property

        Public Overridable Function Serialize() As String

            Dim sr As StreamReader = Nothing
            Dim ms As MemoryStream = Nothing
            ' Serialization leaves the stream position at its end, so the seek back to the start
            ' inside this block is what lets ReadToEnd return the XML instead of an empty string.
            Try
                ' Create a new memory stream object to contain the serialized object.
                ms = New MemoryStream()

                ' Serializes the object and inserts the result in the memory stream.
                Serializer.Serialize(ms, Me)

                ' Reset the stream to the beginning.
                ms.Seek(0, SeekOrigin.Begin)

                ' Create a stream reader to extract the serialized object.
                sr = New StreamReader(ms)

                ' Return the serialized object.
                Return sr.ReadToEnd
            Finally
                If sr IsNot Nothing Then sr.Dispose()
                If ms IsNot Nothing Then ms.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Both ByRef outputs are cleared first, so after False obj is Nothing and exception holds
        ''' the error, and after True exception is Nothing.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As ComprobanteAddenda, _
                                           ByRef exception As Exception) As Boolean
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
        ''' Drops the exception, so the caller learns only whether parsing worked.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String, _
                                           ByRef obj As ComprobanteAddenda) As Boolean
            Dim exception As Exception = Nothing

            Return Deserialize(xml, obj, exception)
        End Function

        ''' <summary>
        ''' Throws on malformed text or an unexpected root element; only the Boolean overloads turn
        ''' those exceptions into a False result.
        ''' </summary>
        Public Shared Function Deserialize(ByVal xml As String) As ComprobanteAddenda
            Dim xs As Xml.XmlReader = Nothing
            Dim sr As StringReader = Nothing
            Try
                sr = New StringReader(xml)
                xs = System.Xml.XmlReader.Create(sr)
                Return CType(ComprobanteAddenda.Serializer.Deserialize(xs), ComprobanteAddenda)
            Finally
                If sr IsNot Nothing Then sr.Dispose()
            End Try
        End Function

        Public Overridable Function SaveToFile(ByVal fileName As String, _
                                               ByRef exception As Exception) As Boolean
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
        ''' The XML is built before the file is opened, so a serialization failure throws before any
        ''' existing file at fileName is touched; CreateText then overwrites that file, and
        ''' WriteLine adds a line break after the XML.
        ''' </summary>
        Public Overridable Sub SaveToFile(ByVal fileName As String)
            Dim stm As StreamWriter = Nothing
            Try
                Dim xml As String = Serialize()

                Dim ArchivoXML As New FileInfo(fileName)

                stm = ArchivoXML.CreateText

                stm.WriteLine(xml)

                stm.Close()
            Finally
                If stm IsNot Nothing Then stm.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Same contract as the Boolean Deserialize: obj is Nothing and exception is set whenever
        ''' the file can't be opened, read or parsed.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String, _
                                            ByRef obj As ComprobanteAddenda, _
                                            ByRef exception As Exception) As Boolean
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
                                            ByRef obj As ComprobanteAddenda) As Boolean
            Dim exception As Exception = Nothing

            Return LoadFromFile(fileName, obj, exception)
        End Function

        ''' <summary>
        ''' FileMode.Open makes a missing file throw; the whole text is read and both streams closed
        ''' before parsing, so Deserialize works on the string alone.
        ''' </summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteAddenda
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

#Region " Clone "

        ''' <summary>
        ''' MemberwiseClone gives a shallow copy: the clone shares the same list in Any, so adding
        ''' or removing elements through either object changes both.
        ''' </summary>
        Public Overridable Function Clone() As ComprobanteAddenda
            Return DirectCast(Me.MemberwiseClone(), ComprobanteAddenda)
        End Function

#End Region

    End Class
End Namespace
