' Stores a list of server connection settings and a list of field-binding maps as XML, and reads
' them back. CLS_ExternalTable_Info is the root. Each ServerConfig entry holds an Id, a Key,
' connection values and three custom strings, and each BindingFields entry holds a ConfigId, a
' ConfigKey and FieldName/BindingFieldName pairs. Saving goes from SaveToFile through Serialize to
' the shared Serializer. Before that, Server, UserName, Password, DataBaseName and TableName are
' passed through CLS_Encryption.Encrypt, and afterwards they are run back through Decrypt on the
' live object. LoadFromFile reads the text, calls Deserialize, then passes the same five values
' through Decrypt.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace EntityObjects
''' <summary>
''' With no ElementName, the root element takes the class name CLS_ExternalTable_Info and is written
''' in no XML namespace.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
Public Class CLS_ExternalTable_Info

    ''' <summary>
    ''' Nothing on a new instance; the loops in SaveToFile and LoadFromFile test for Nothing before
    ''' walking the list and also skip Nothing items inside it.
    ''' </summary>
    Private serverConfigField As List(Of CLS_ExternalTable_InfoServerConfig)

    ''' <summary>
    ''' Nothing on a new instance; it is only read or written by XML serialization, never
    ''' transformed by the save and load methods.
    ''' </summary>
    Private bindingFieldsField As List(Of CLS_ExternalTable_InfoBindingFields)

    ''' <summary>
    ''' Backing field for Serializer; one instance is shared by every object and by the shared
    ''' Deserialize.
    ''' </summary>
    Private Shared sSerializer As System.Xml.Serialization.XmlSerializer

    ''' <summary>
    ''' XmlElement on a list writes each item as its own ServerConfig element directly under the
    ''' root, with no wrapping list element, so two configs give two sibling ServerConfig elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ServerConfig")>
    Public Property ServerConfig() As List(Of CLS_ExternalTable_InfoServerConfig)
        Get
            Return Me.serverConfigField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoServerConfig))
            Me.serverConfigField = value
        End Set
    End Property

    ''' <summary>
    ''' Same layout as ServerConfig: each entry becomes a sibling BindingFields element under the
    ''' root.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("BindingFields")>
    Public Property BindingFields() As List(Of CLS_ExternalTable_InfoBindingFields)
        Get
            Return Me.bindingFieldsField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFields))
            Me.bindingFieldsField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first read and reused afterwards, so all Serialize and Deserialize calls for this
    ''' type go through the same XmlSerializer.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(CLS_ExternalTable_Info))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the XML into a memory stream, rewinds it and reads it back as a string. The encoding
    ''' argument reaches only the XmlWriter, so it sets the bytes produced and the encoding named in
    ''' the XML declaration. The StreamReader detects a byte-order mark if one was written and
    ''' otherwise reads UTF-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize(ByVal encoding As System.Text.Encoding) As String
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim memoryStream As System.IO.MemoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream()
            Dim xmlWriterSettings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            xmlWriterSettings.Encoding = encoding
            Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(memoryStream, xmlWriterSettings)
            Serializer.Serialize(xmlWriter, Me)
            ' Without rewinding, the reader would start at the end of the written data and return
            ' an empty string.
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream)
            Return streamReader.ReadToEnd()
        Finally
            ' The reader is disposed first, which also closes memoryStream; the later Dispose on
            ' the stream has no further effect.
            If (streamReader IsNot Nothing) Then
                streamReader.Dispose()
            End If
            If (memoryStream IsNot Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Defaults to UTF-8.
    ''' </summary>
    Public Overridable Overloads Function Serialize() As String
        Return Serialize(System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Clears obj and exception first, so a failure returns False with obj Nothing and the caught
    ''' exception. Values come back exactly as stored in the XML, without the Decrypt step that
    ''' LoadFromFile applies.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but discards the exception, so only the Boolean signals failure.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim exception As System.Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root element other than CLS_ExternalTable_Info; a Nothing
    ''' xml makes the StringReader constructor throw ArgumentNullException.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As CLS_ExternalTable_Info
        Dim stringReader As System.IO.StringReader = Nothing
        Try
            stringReader = New System.IO.StringReader(xml)
            Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader)), CLS_ExternalTable_Info)
        Finally
            If (stringReader IsNot Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns False and the exception instead of throwing; the inner call's Finally block has
    ''' already run by then.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch e As System.Exception
            exception = e
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 variant of the exception-returning save.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        Return SaveToFile(fileName, System.Text.Encoding.UTF8, exception)
    End Function

    ''' <summary>
    ''' Throwing variant with UTF-8.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        SaveToFile(fileName, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Order matters: the five connection values are replaced by their Encrypt output before
    ''' Serialize, so the file holds those outputs. The Finally block then runs Decrypt on each
    ''' item, even when writing fails, leaving Decrypt(Encrypt(x)) in each field of the live object.
    ''' The file is written by a UTF-8 StreamWriter with append False, replacing any existing file,
    ''' whatever encoding is passed.
    ''' </summary>
    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding)
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Dim xmlString As String
        Dim configItem As CLS_ExternalTable_InfoServerConfig
        Dim encrypted As Boolean = False
        Try
            If ServerConfig IsNot Nothing Then
                For Each configItem In ServerConfig
                    If configItem IsNot Nothing Then
                        configItem.Server = CLS_Encryption.Encrypt(configItem.Server)
                        configItem.UserName = CLS_Encryption.Encrypt(configItem.UserName)
                        configItem.Password = CLS_Encryption.Encrypt(configItem.Password)
                        configItem.DataBaseName = CLS_Encryption.Encrypt(configItem.DataBaseName)
                        configItem.TableName = CLS_Encryption.Encrypt(configItem.TableName)
                    End If
                Next
            End If
            ' Set only after the whole Encrypt loop has finished. If Encrypt throws part-way, the
            ' Finally block skips Decrypt entirely, and items already processed keep their Encrypt
            ' output.
            encrypted = True
            xmlString = Serialize(encoding)
            streamWriter = New System.IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (streamWriter IsNot Nothing) Then
                streamWriter.Dispose()
            End If
            If encrypted AndAlso ServerConfig IsNot Nothing Then
                For Each decryptedItem As CLS_ExternalTable_InfoServerConfig In ServerConfig
                    If decryptedItem IsNot Nothing Then
                        decryptedItem.Server = CLS_Encryption.Decrypt(decryptedItem.Server)
                        decryptedItem.UserName = CLS_Encryption.Decrypt(decryptedItem.UserName)
                        decryptedItem.Password = CLS_Encryption.Decrypt(decryptedItem.Password)
                        decryptedItem.DataBaseName = CLS_Encryption.Decrypt(decryptedItem.DataBaseName)
                        decryptedItem.TableName = CLS_Encryption.Decrypt(decryptedItem.TableName)
                    End If
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False with obj Nothing and the exception when the file is missing or unreadable,
    ''' when its XML does not match this type, or when Decrypt throws.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As System.Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 variant of the exception-returning load.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As System.Exception) As Boolean
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8, obj, exception)
    End Function

    ''' <summary>
    ''' Discards the exception, so only the Boolean signals failure.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim exception As System.Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Throwing variant with UTF-8.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As CLS_ExternalTable_Info
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' When fileName does not exist, first writes this object there, so its five connection values
    ''' pass through Encrypt and back. It then always loads and returns a new object from the file.
    ''' If the file already exists, this instance's contents are not used for the result.
    ''' </summary>
    Public Function LoadOrSaveFromFile(ByVal fileName As String) As CLS_ExternalTable_Info
        If Not System.IO.File.Exists(fileName) Then
            SaveToFile(fileName)
        End If
        Return LoadFromFile(fileName, System.Text.Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Reads the whole file with the given encoding and closes it before parsing, then
    ''' deserializes. It then runs Decrypt in place over the five connection values of each
    ''' non-Nothing ServerConfig item. FileMode.Open makes a missing file throw
    ''' FileNotFoundException. BindingFields and the other ServerConfig fields are returned as read.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal encoding As System.Text.Encoding) As CLS_ExternalTable_Info
        Dim file As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim result As CLS_ExternalTable_Info
        Try
            file = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(file, encoding)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()
            result = Deserialize(xmlString)
            If result IsNot Nothing AndAlso result.ServerConfig IsNot Nothing Then
                ' Walks the backing field directly; it is the same list the ServerConfig check
                ' above has just read.
                For Each configItem As CLS_ExternalTable_InfoServerConfig In result.serverConfigField
                    If configItem IsNot Nothing Then
                        configItem.Server = CLS_Encryption.Decrypt(configItem.Server)
                        configItem.UserName = CLS_Encryption.Decrypt(configItem.UserName)
                        configItem.Password = CLS_Encryption.Decrypt(configItem.Password)
                        configItem.DataBaseName = CLS_Encryption.Decrypt(configItem.DataBaseName)
                        configItem.TableName = CLS_Encryption.Decrypt(configItem.TableName)
                    End If
                Next
            End If
            Return result
        Finally
            If (file IsNot Nothing) Then
                file.Dispose()
            End If
            If (sr IsNot Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class

''' <summary>
''' One connection entry, written as child elements named after its properties.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoServerConfig

    ''' <summary>
    ''' Written as an int element and never passed through Encrypt, so it stays as entered in the
    ''' file.
    ''' </summary>
    Private idField As Integer

    ''' <summary>
    ''' Key and the three custom fields are saved and loaded as plain strings, without Encrypt or
    ''' Decrypt.
    ''' </summary>
    Private keyField As String

    Private serverField As String

    Private userNameField As String

    Private passwordField As String

    Private dataBaseNameField As String

    ''' <summary>
    ''' Backing field for TableName, the fifth value run through Encrypt on save and Decrypt on
    ''' load.
    ''' </summary>
    Private TableNameField As String

    Private customField1Field As String

    Private customField2Field As String

    Private customField3Field As String

    <System.Xml.Serialization.XmlElementAttribute(DataType:="int")>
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
''' One binding entry: a ConfigId and ConfigKey plus its list of field pairs.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoBindingFields

    Private configIdField As Integer

    Private configKeyField As String

    ''' <summary>
    ''' Each pair is written as a repeated Field element inside its BindingFields element, with no
    ''' wrapper; the list is Nothing until set or deserialized.
    ''' </summary>
    Private fieldField As List(Of CLS_ExternalTable_InfoBindingFieldsField)

    <System.Xml.Serialization.XmlElementAttribute(DataType:="int")>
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

    <System.Xml.Serialization.XmlElementAttribute("Field")>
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
''' One pair linking a FieldName to a BindingFieldName; both are plain strings, each written as a
''' child element of Field.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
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
