' Maps a pair of string values, impuesto and importe, to and from XML as two attributes on a
' single element. Serialize turns the object into text through a memory stream, and Deserialize
' parses text back. SaveToFile and LoadFromFile wrap those two with file access. The ByRef
' overloads turn any exception into a False result. A single shared serializer is built on first
' use.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.XMLPelriVia
''' <summary>
''' Both values are attributes, not child elements, and both are strings. For example, importe set
''' to "16.00" is written as importe="16.00", with no number formatting applied.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class ComprobanteImpuestosRetencionesRetencion
    
    Private impuestoField As String
    
    Private importeField As String

    ''' <summary>
    ''' One serializer for this class, shared by all instances. It is Nothing until first use.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property impuesto() As String
        Get
            Return Me.impuestoField
        End Get
        Set
            Me.impuestoField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property importe() As String
        Get
            Return Me.importeField
        End Get
        Set
            Me.importeField = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the serializer on first access and returns that same object on every later access.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ComprobanteImpuestosRetencionesRetencion))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Rewinds the stream after writing, because reading from the end position would give
            ' an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            Return sr.ReadToEnd()
        Finally
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
            If Not (ms Is Nothing) Then
                ms.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Outputs are reset to Nothing before the attempt. When the result is False, obj is therefore
    ''' Nothing.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion, ByRef exception As Exception) As Boolean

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
    ''' Drops the exception and keeps only the success flag.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean

        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' A StringReader over Nothing throws, and so does text whose root the serializer does not
    ''' expect. This overload lets both exceptions reach the caller.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As ComprobanteImpuestosRetencionesRetencion

        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            Return Serializer.Deserialize(XmlReader.Create(sr))
        Finally
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Any exception from writing is caught and handed back through the ByRef argument.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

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
    ''' Overwrites any existing file with the serialized XML plus a trailing newline. Close and the
    ''' Finally Dispose release the writer on both success and failure.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)

        Dim sw As StreamWriter = Nothing

        Try

            Dim xml As String = Serialize()

            Dim fi As FileInfo = New FileInfo(fileName)

            sw = fi.CreateText()

            sw.WriteLine(xml)

            sw.Close()

        Finally
            If Not (sw Is Nothing) Then
                sw.Dispose()
            End If
        End Try

    End Sub

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ComprobanteImpuestosRetencionesRetencion) As Boolean

        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Opens the file read-only and fails if it is missing. The text is read in full, then parsed
    ''' by Deserialize.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ComprobanteImpuestosRetencionesRetencion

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
            If Not (fs Is Nothing) Then
                fs.Dispose()
            End If
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Copies field by field. With only string fields, nothing mutable is shared between the copy
    ''' and the original.
    ''' </summary>
    Public Overridable Function Clone() As ComprobanteImpuestosRetencionesRetencion

        Return CType(Me.MemberwiseClone(), ComprobanteImpuestosRetencionesRetencion)

    End Function
End Class

End Namespace
