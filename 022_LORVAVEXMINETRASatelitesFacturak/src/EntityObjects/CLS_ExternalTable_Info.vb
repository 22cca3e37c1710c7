' Reads and writes, as XML on disk, a list of ServerConfig connection entries and a list of
' BindingFields entries, which hold FieldName and BindingFieldName pairs under a ConfigId and
' ConfigKey. SaveToFile passes Server, UserName, Password, DataBaseName and TableName of each
' ServerConfig through CLS_Encryption.Encrypt before writing and restores them afterwards.
' LoadFromFile decrypts the same five after reading, so those values are plain in memory and in
' encrypted form in the file. The overloads funnel into one Serialize, Deserialize, SaveToFile and
' LoadFromFile that do the work.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Namespace EntityObjects
''' <summary>
''' XmlRoot with an empty namespace and no element name, so the root tag is the class name with no
''' namespace.
''' </summary>
<Serializable()>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<DebuggerStepThrough()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True)>
<XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class CLS_ExternalTable_Info

    ''' <summary>
    ''' Both lists start as Nothing, so code that adds items must assign a list first. Save and load
    ''' skip a null ServerConfig.
    ''' </summary>
    Private serverConfigField As List(Of CLS_ExternalTable_InfoServerConfig)

    Private bindingFieldsField As List(Of CLS_ExternalTable_InfoBindingFields)

    ''' <summary>
    ''' XmlElement on a list writes each item as its own ServerConfig element directly under the
    ''' root, with no wrapping element.
    ''' </summary>
    <XmlElement("ServerConfig")>
    Public Property ServerConfig() As List(Of CLS_ExternalTable_InfoServerConfig)
        Get
            Return Me.serverConfigField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoServerConfig))
            Me.serverConfigField = value
        End Set
    End Property

    <XmlElement("BindingFields")>
    Public Property BindingFields() As List(Of CLS_ExternalTable_InfoBindingFields)
        Get
            Return Me.bindingFieldsField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFields))
            Me.bindingFieldsField = value
        End Set
    End Property

#Region "Serialization"

    ''' <summary>
    ''' Shared by all instances: the Serializer property builds it on first use and reuses it, so it
    ''' is not rebuilt on every call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(CLS_ExternalTable_Info))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes this object into a MemoryStream through an XmlWriter whose declaration uses the given
    ''' encoding, rewinds the stream and reads it back as a string. The Finally block disposes the
    ''' reader and the stream even when serialization throws.
    ''' </summary>
    Public Overridable Function Serialize(ByVal encoding As Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream()
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = encoding

            Dim writer As XmlWriter = XmlWriter.Create(memStream, settings)
            Serializer.Serialize(writer, Me)
            memStream.Seek(0, SeekOrigin.Begin)

            reader = New StreamReader(memStream)
            Return reader.ReadToEnd
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (memStream Is Nothing) Then
                memStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses UTF-8.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' On any exception, obj stays Nothing, the exception is passed back and False is returned. On
    ''' success, exception is Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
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
    ''' Discards the exception, so callers see only True or False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim err As Exception = Nothing
        Return Deserialize(xml, obj, err)
    End Function

    ''' <summary>
    ''' Throws on malformed XML, on a root that does not match, or on a null string (from
    ''' StringReader). Unlike LoadFromFile, it decrypts nothing, so XML taken from a saved file
    ''' still holds the encrypted connection strings.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As CLS_ExternalTable_Info
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), CLS_ExternalTable_Info)
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Turns any exception from the two-argument SaveToFile into False and passes the exception
    ''' back. That method's Finally block has already run by the time this catch sees the error.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 form of the overload above.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throws on failure, unlike the Boolean overloads.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Order matters. The five connection fields are encrypted in place, serialized and written,
    ''' then decrypted back, also when the write fails, so this instance keeps plain values in
    ''' memory. Restoring them depends on Decrypt undoing Encrypt.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String, ByVal encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        ' Becomes True only after every item has been encrypted, and the restore pass runs only
        ' when it is True. If an Encrypt call throws partway, the flag stays False and the values
        ' already encrypted are left in that form in memory.
        Dim encrypted As Boolean = False
        Try
            If Not Me.ServerConfig Is Nothing Then
                Dim item As CLS_ExternalTable_InfoServerConfig
                For Each item In Me.ServerConfig
                    ' Null items are skipped here and in the restore pass.
                    If ((Not item Is Nothing)) Then
                        With item
                            .Server = CLS_Encryption.Encrypt(.Server)
                            .UserName = CLS_Encryption.Encrypt(.UserName)
                            .Password = CLS_Encryption.Encrypt(.Password)
                            .DataBaseName = CLS_Encryption.Encrypt(.DataBaseName)
                            .TableName = CLS_Encryption.Encrypt(.TableName)
                        End With
                    End If
                Next
            End If
            encrypted = True

            ' Serialized after encryption, so the XML holds the encrypted strings.
            Dim xmlString As String = Serialize(encoding)
            ' False means an existing file is overwritten, not appended to. The file is always
            ' written as UTF-8; the encoding argument only reaches Serialize.
            writer = New StreamWriter(fileName, False, System.Text.Encoding.UTF8)
            writer.WriteLine(xmlString)
            writer.Close()

        Finally
            ' The writer is released before the decrypt pass, so the file is closed even if a
            ' Decrypt call throws.
            If Not (writer Is Nothing) Then
                writer.Dispose()
            End If
            'Restauramos los valores(queremos que en memoria se usen desencriptados)
            If encrypted AndAlso Not Me.ServerConfig Is Nothing Then
                Dim item As CLS_ExternalTable_InfoServerConfig
                For Each item In Me.ServerConfig
                    If ((Not item Is Nothing)) Then
                        With item
                            .Server = CLS_Encryption.Decrypt(.Server)
                            .UserName = CLS_Encryption.Decrypt(.UserName)
                            .Password = CLS_Encryption.Decrypt(.Password)
                            .DataBaseName = CLS_Encryption.Decrypt(.DataBaseName)
                            .TableName = CLS_Encryption.Decrypt(.TableName)
                        End With
                    End If
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Catches any failure, such as a missing file, bad XML or a Decrypt error. It reports the
    ''' exception, leaves obj as Nothing and returns False.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 form of the overload above.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Discards the exception; only True or False reaches the caller.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim err As Exception = Nothing
        Return LoadFromFile(fileName, obj, err)
    End Function

    ''' <summary>
    ''' Throws on failure, like the encoding overload it calls.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As CLS_ExternalTable_Info
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Instance method. When the file is missing, it first saves this instance to create it. It
    ''' then always reads the file back and returns a new object with decrypted values; this
    ''' instance is not replaced. When the file exists, this instance's contents play no part.
    ''' </summary>
    Public Function LoadOrSaveFromFile(ByVal fileName As String) As CLS_ExternalTable_Info
        If Not System.IO.File.Exists(fileName) Then
            SaveToFile(fileName)
        End If
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file with the given encoding, deserializes it, then decrypts the five
    ''' connection fields of each non-null ServerConfig item. Id, Key and the custom fields come
    ''' back as stored. FileMode.Open throws when the file does not exist.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As Encoding) As CLS_ExternalTable_Info
        Dim stream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(stream, encoding)
            Dim xmlString As String = reader.ReadToEnd()
            ' Both are closed right after reading. The Finally block disposes them again, which
            ' does nothing for already closed streams.
            reader.Close()
            stream.Close()
            Dim cls_tab As CLS_ExternalTable_Info
            cls_tab = Deserialize(xmlString)

            ' Guards against both a null result and a null ServerConfig list before decrypting.
            If Not cls_tab Is Nothing AndAlso Not cls_tab.ServerConfig Is Nothing Then
                Dim item As CLS_ExternalTable_InfoServerConfig
                For Each item In cls_tab.serverConfigField
                    If ((Not item Is Nothing)) Then
                        With item
                            ' Must cover exactly the five fields that SaveToFile encrypts. Adding
                            ' a field to one side only leaves it unreadable or transformed twice.
                            .Server = CLS_Encryption.Decrypt(.Server)
                            .UserName = CLS_Encryption.Decrypt(.UserName)
                            .Password = CLS_Encryption.Decrypt(.Password)
                            .DataBaseName = CLS_Encryption.Decrypt(.DataBaseName)
                            .TableName = CLS_Encryption.Decrypt(.TableName)
                        End With
                    End If
                Next
            End If

            Return cls_tab
        Finally
            If Not (stream Is Nothing) Then
                stream.Dispose()
            End If
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function

#End Region
End Class

''' <summary>
''' One connection entry. Id is written as an xs:int element and the other members as string
''' elements.
''' </summary>
<Serializable()>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<DebuggerStepThrough()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoServerConfig

    Private idField As Integer

    ''' <summary>
    ''' Key, like Id and the three custom fields, never passes through CLS_Encryption, so it is
    ''' stored in the file as it is in memory.
    ''' </summary>
    Private keyField As String

    Private serverField As String

    Private userNameField As String

    Private passwordField As String

    Private dataBaseNameField As String

    ''' <summary>
    ''' TableName is one of the five values encrypted on save and decrypted on load.
    ''' </summary>
    Private TableNameField As String

    Private customField1Field As String

    Private customField2Field As String

    Private customField3Field As String

    <XmlElement(DataType:="int")>
    Public Property Id() As Integer
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Integer)
            Me.idField = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return Me.serverField
        End Get
        Set(ByVal value As String)
            Me.serverField = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set(ByVal value As String)
            Me.userNameField = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set(ByVal value As String)
            Me.passwordField = value
        End Set
    End Property

    Public Property DataBaseName() As String
        Get
            Return Me.dataBaseNameField
        End Get
        Set(ByVal value As String)
            Me.dataBaseNameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.TableNameField
        End Get
        Set(ByVal value As String)
            Me.TableNameField = value
        End Set
    End Property

    Public Property CustomField1() As String
        Get
            Return Me.customField1Field
        End Get
        Set(ByVal value As String)
            Me.customField1Field = value
        End Set
    End Property

    Public Property CustomField2() As String
        Get
            Return Me.customField2Field
        End Get
        Set(ByVal value As String)
            Me.customField2Field = value
        End Set
    End Property

    Public Property CustomField3() As String
        Get
            Return Me.customField3Field
        End Get
        Set(ByVal value As String)
            Me.customField3Field = value
        End Set
    End Property
End Class

''' <summary>
''' Holds a mapping group. Nothing in this file checks that ConfigId or ConfigKey matches an
''' existing ServerConfig Id or Key.
''' </summary>
<Serializable()>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<DebuggerStepThrough()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoBindingFields

    Private configIdField As Integer

    Private configKeyField As String

    ''' <summary>
    ''' Starts as Nothing. Each item is written as its own Field element under BindingFields, with
    ''' no wrapper.
    ''' </summary>
    Private fieldField As List(Of CLS_ExternalTable_InfoBindingFieldsField)

    <XmlElement(DataType:="int")>
    Public Property ConfigId() As Integer
        Get
            Return Me.configIdField
        End Get
        Set(ByVal value As Integer)
            Me.configIdField = value
        End Set
    End Property

    Public Property ConfigKey() As String
        Get
            Return Me.configKeyField
        End Get
        Set(ByVal value As String)
            Me.configKeyField = value
        End Set
    End Property

    <XmlElement("Field")>
    Public Property Field() As List(Of CLS_ExternalTable_InfoBindingFieldsField)
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFieldsField))
            Me.fieldField = value
        End Set
    End Property
End Class

''' <summary>
''' One pair of names, stored as strings with no validation or encryption.
''' </summary>
<Serializable()>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<DebuggerStepThrough()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoBindingFieldsField

    Private fieldNameField As String

    Private bindingFieldNameField As String

    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property

    Public Property BindingFieldName() As String
        Get
            Return Me.bindingFieldNameField
        End Get
        Set(ByVal value As String)
            Me.bindingFieldNameField = value
        End Set
    End Property
End Class

End Namespace
