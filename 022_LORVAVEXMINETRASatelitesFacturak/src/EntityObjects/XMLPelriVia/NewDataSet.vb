' Wraps a list of Comprobante objects as the root of an XML document, with each item written as a
' sibling Comprobante element directly under the root. The list is created in the constructor. The
' whole list is turned into text or a file, and back, through Serialize, Deserialize, SaveToFile
' and LoadFromFile, using one shared serializer built on first use. The ByRef overloads report
' failure as False instead of throwing.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Collections.Generic

Namespace EntityObjects.XMLPelriVia
''' <summary>
''' The root element carries no namespace, and its name comes from the class.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class NewDataSet
    
    ''' <summary>
    ''' Holds the items in order. The order of the list is the order of the Comprobante elements.
    ''' </summary>
    Private itemsField As List(Of Comprobante)

    Private Shared sSerializer As XmlSerializer

    
    Public Sub New()
        MyBase.New
        ' Starts with an empty list so callers can add items at once. The setter can still replace
        ' the list with another one or with Nothing.
        Me.itemsField = New List(Of Comprobante)()
    End Sub
    
    ''' <summary>
    ''' There is no wrapper element. A list of three items gives three Comprobante elements side by
    ''' side under the root, and an empty list writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Comprobante")>  _
    Public Property Items() As List(Of Comprobante)
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                ' Built once for NewDataSet and reused by every later call.
                sSerializer = New XmlSerializer(GetType(NewDataSet))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            ' The whole list is written in one pass. Rewinding afterwards lets ReadToEnd return
            ' all of it.
            Serializer.Serialize(ms, Me)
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
    ''' Resets both outputs first and returns False for any failure, so obj is Nothing whenever the
    ''' result is False.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As NewDataSet, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As NewDataSet) As Boolean

        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)

    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As NewDataSet

        Dim sr As StringReader = Nothing

        Try
            sr = New StringReader(xml)
            ' A document with no Comprobante elements yields an instance with an empty Items list,
            ' since the constructor has already created it.
            Return Serializer.Deserialize(XmlReader.Create(sr))
        Finally
            If Not (sr Is Nothing) Then
                sr.Dispose()
            End If
        End Try

    End Function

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
    ''' CreateText overwrites any existing file. Close, then Dispose in Finally, releases the writer
    ''' whether or not writing succeeded.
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

    ''' <summary>
    ''' Catches failures from opening, reading or parsing and reports them as False.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As NewDataSet, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As NewDataSet) As Boolean

        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Reads the file fully into a string and parses it with Deserialize. FileMode.Open fails if
    ''' the file does not exist.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As NewDataSet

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
    ''' MemberwiseClone copies the reference to the list, not its items. Adding to or removing from
    ''' Items on the clone therefore changes the original too, until one side's Items is replaced.
    ''' </summary>
    Public Overridable Function Clone() As NewDataSet

        Return CType(Me.MemberwiseClone(), NewDataSet)

    End Function
End Class

End Namespace
