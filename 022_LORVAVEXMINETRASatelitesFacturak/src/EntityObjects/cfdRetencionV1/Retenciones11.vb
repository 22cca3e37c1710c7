' Maps a Retenciones document and its RetencionesEmisor part to and from XML in a fixed schema
' namespace. Retenciones writes its child objects (Emisor, Receptor, Periodo, Totales,
' Complemento, Addenda) as elements, and its header values as attributes on the root.
' RetencionesEmisor holds three string attributes. Each class has its own serializer, built on
' first use, and the same path: Serialize writes through a memory stream, LoadFromFile reads a
' whole file and parses it as a string, and the ByRef overloads turn exceptions into False. With
' Option Strict Off, the Object returned by the serializer is converted to the class type without
' an explicit cast.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Namespace EntityObjects.cfdRetencionV1
''' <summary>
''' The root element lives in the namespace set here. Version, FolioInt, Sello, NumCert, Cert,
''' FechaExp, CveRetenc and DescRetenc become attributes on it. The six object properties become
''' child elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1", IsNullable:=false)>  _
Public Class Retenciones
    
    Private emisorField As RetencionesEmisor
    
    Private receptorField As RetencionesReceptor
    
    Private periodoField As RetencionesPeriodo
    
    Private totalesField As RetencionesTotales
    
    Private complementoField As RetencionesComplemento
    
    Private addendaField As RetencionesAddenda
    
    Private versionField As String
    
    Private folioIntField As String
    
    Private selloField As String
    
    Private numCertField As String
    
    Private certField As String
    
    ''' <summary>
    ''' FechaExp is a Date, so the serializer writes it as a date-time text value and parses it
    ''' back. If it is never set, it stays at the Date default.
    ''' </summary>
    Private fechaExpField As Date
    
    ''' <summary>
    ''' Typed as c_Retenciones and written as an attribute of the root.
    ''' </summary>
    Private cveRetencField As c_Retenciones
    
    Private descRetencField As String

    Private Shared sSerializer As XmlSerializer

    
    ''' <summary>
    ''' Every child object is created here, so after construction none of Emisor through Addenda is
    ''' Nothing, and Version reads "1.0". The serializer runs this constructor before reading XML,
    ''' so a document without a Version attribute still loads with "1.0". An untouched Complemento
    ''' or Addenda is still written as an element, even though it holds nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.addendaField = New RetencionesAddenda()
        Me.complementoField = New RetencionesComplemento()
        Me.totalesField = New RetencionesTotales()
        Me.periodoField = New RetencionesPeriodo()
        Me.receptorField = New RetencionesReceptor()
        Me.emisorField = New RetencionesEmisor()
        Me.versionField = "1.0"
    End Sub
    
    ''' <summary>
    ''' The setters accept Nothing. A child set to Nothing is then omitted from the XML.
    ''' </summary>
    Public Property Emisor() As RetencionesEmisor
        Get
            Return Me.emisorField
        End Get
        Set
            Me.emisorField = value
        End Set
    End Property
    
    Public Property Receptor() As RetencionesReceptor
        Get
            Return Me.receptorField
        End Get
        Set
            Me.receptorField = value
        End Set
    End Property
    
    Public Property Periodo() As RetencionesPeriodo
        Get
            Return Me.periodoField
        End Get
        Set
            Me.periodoField = value
        End Set
    End Property
    
    Public Property Totales() As RetencionesTotales
        Get
            Return Me.totalesField
        End Get
        Set
            Me.totalesField = value
        End Set
    End Property
    
    Public Property Complemento() As RetencionesComplemento
        Get
            Return Me.complementoField
        End Get
        Set
            Me.complementoField = value
        End Set
    End Property
    
    Public Property Addenda() As RetencionesAddenda
        Get
            Return Me.addendaField
        End Get
        Set
            Me.addendaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Header values are plain strings with no format checks. Any left as Nothing are omitted from
    ''' the root's attributes.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FolioInt() As String
        Get
            Return Me.folioIntField
        End Get
        Set
            Me.folioIntField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Sello() As String
        Get
            Return Me.selloField
        End Get
        Set
            Me.selloField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property NumCert() As String
        Get
            Return Me.numCertField
        End Get
        Set
            Me.numCertField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Cert() As String
        Get
            Return Me.certField
        End Get
        Set
            Me.certField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property FechaExp() As Date
        Get
            Return Me.fechaExpField
        End Get
        Set
            Me.fechaExpField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property CveRetenc() As c_Retenciones
        Get
            Return Me.cveRetencField
        End Get
        Set
            Me.cveRetencField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property DescRetenc() As String
        Get
            Return Me.descRetencField
        End Get
        Set
            Me.descRetencField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from the RetencionesEmisor serializer, because each class keeps its own,
    ''' created on first use.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(Retenciones))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes the whole tree: the root with its attributes, plus every child object that is not
    ''' Nothing.
    ''' </summary>
    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Rewinds after writing so ReadToEnd starts from the first byte instead of returning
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
    ''' Resets both outputs, then catches any parse error, so a False result always comes with obj
    ''' set to Nothing and the exception filled in.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Retenciones, ByRef exception As Exception) As Boolean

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
    ''' Discards the exception and returns only whether parsing worked.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As Retenciones) As Boolean

        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' XML whose root is not Retenciones in the expected namespace makes the serializer throw. The
    ''' returned Object is converted to Retenciones on return.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As Retenciones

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
    ''' Turns any write failure into False, with the exception passed back.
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
    ''' Writes the full serialized text plus a trailing newline, overwriting any existing file. The
    ''' writer is disposed in Finally even if writing fails.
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
    ''' Covers a missing file, a read error and bad XML alike, returning False with the exception.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Retenciones) As Boolean

        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Opens the file read-only, which requires it to exist, then reads it whole into a string and
    ''' hands it to Deserialize.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As Retenciones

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
End Class

''' <summary>
''' Inside a Retenciones document, this class appears as the Emisor element, with its three values
''' written as attributes. It can also be serialized, parsed, saved and loaded on its own, through
''' its own shared serializer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>  _
Public Class RetencionesEmisor
    
    ''' <summary>
    ''' All three values are strings with no checks. Any left as Nothing is omitted from the XML.
    ''' </summary>
    Private rFCEmisorField As String
    
    Private nomDenRazSocEField As String
    
    Private cURPEField As String

    ''' <summary>
    ''' Shared by every RetencionesEmisor instance and created on first use.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property RFCEmisor() As String
        Get
            Return Me.rFCEmisorField
        End Get
        Set
            Me.rFCEmisorField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property NomDenRazSocE() As String
        Get
            Return Me.nomDenRazSocEField
        End Get
        Set
            Me.nomDenRazSocEField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property CURPE() As String
        Get
            Return Me.cURPEField
        End Get
        Set
            Me.cURPEField = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same serializer on every call after the first.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(RetencionesEmisor))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes only this part. The text is a standalone document with its own declaration, not
    ''' the fragment that sits inside Retenciones.
    ''' </summary>
    Public Overridable Function Serialize() As String

        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing

        Try
            ms = New MemoryStream()
            Serializer.Serialize(ms, Me)
            ' Rewinds the stream, because writing leaves the position at the end.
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
    ''' Clears both outputs first, so on False obj is Nothing and exception holds the cause.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesEmisor, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As RetencionesEmisor) As Boolean

        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)

    End Function

    ''' <summary>
    ''' Throws for a Nothing string, malformed text or an unexpected root. The Object result is
    ''' converted to RetencionesEmisor on return.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As RetencionesEmisor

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
    ''' Overwrites any existing file with the XML plus a newline, and disposes the writer in
    ''' Finally.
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesEmisor, ByRef exception As Exception) As Boolean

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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As RetencionesEmisor) As Boolean

        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)

    End Function

    ''' <summary>
    ''' Fails if the file is missing. Otherwise it reads the whole file and parses it through
    ''' Deserialize.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As RetencionesEmisor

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
End Class

End Namespace
