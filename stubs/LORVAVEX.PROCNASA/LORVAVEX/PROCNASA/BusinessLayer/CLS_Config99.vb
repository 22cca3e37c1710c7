' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99: the project configuration,
' kept in the XML file <Path>\<Name>.sys (format in this project's README.md).
Imports System.IO
Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Config99
        Private Shared ReadOnly Keys As String() = {"Server", "Username", "Password", "DbSystem", "DbPass", "DbEstuder",
            "SystemConnectionString", "PassConnectionString", "EstuderConnectionString",
            "LicenseCode", "LicenseSerial", "ProjectCode", "ProjectName", "CLAVE_SISTEMA"}
        Private ReadOnly m_Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private m_Schema As DataSet

        Public Property ConfigName As String = "Lorvavex"
        Public Property ConfigPath As String = AppDomain.CurrentDomain.BaseDirectory
        Public Property ConfigFileName As String

        Public Sub New()
        End Sub

        Public Sub New(Name As String)
            Me.New(Name, AppDomain.CurrentDomain.BaseDirectory)
        End Sub

        ''' <summary>Reads Path\Name.sys when it exists.</summary>
        Public Sub New(Name As String, Path As String)
            ConfigName = Name
            If Not String.IsNullOrEmpty(Path) Then ConfigPath = Path
            If File.Exists(FullFileName) Then Read()
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return IO.Path.Combine(ConfigPath, If(String.IsNullOrEmpty(ConfigFileName), ConfigName & ".sys", ConfigFileName))
            End Get
        End Property

        Private Function GetValue(Key As String) As String
            Dim v As String = Nothing
            Return If(m_Values.TryGetValue(Key, v), v, "")
        End Function

        Private Sub SetValue(Key As String, Value As String)
            m_Values(Key) = If(Value, "")
        End Sub

        ''' <summary>The connection string set or read for a database, else the one made of Server/Username/Password and the database name.</summary>
        Private Function ConnectionFor(Key As String, DbKey As String) As String
            Dim cs = GetValue(Key)
            If cs <> "" OrElse GetValue("Server") = "" OrElse GetValue(DbKey) = "" Then Return cs
            Return DataAccess.SqlHelper.BuildSQLConnectionString(Server, Username, Password, GetValue(DbKey))
        End Function

        Public Property Server As String
            Get
                Return GetValue("Server")
            End Get
            Set(value As String)
                SetValue("Server", value)
            End Set
        End Property
        Public Property Username As String
            Get
                Return GetValue("Username")
            End Get
            Set(value As String)
                SetValue("Username", value)
            End Set
        End Property
        Public Property Password As String
            Get
                Return GetValue("Password")
            End Get
            Set(value As String)
                SetValue("Password", value)
            End Set
        End Property
        Public Property DbSystem As String
            Get
                Return GetValue("DbSystem")
            End Get
            Set(value As String)
                SetValue("DbSystem", value)
            End Set
        End Property
        Public Property DbPass As String
            Get
                Return GetValue("DbPass")
            End Get
            Set(value As String)
                SetValue("DbPass", value)
            End Set
        End Property
        Public Property DbEstuder As String
            Get
                Return GetValue("DbEstuder")
            End Get
            Set(value As String)
                SetValue("DbEstuder", value)
            End Set
        End Property
        Public Property SystemConnectionString As String
            Get
                Return ConnectionFor("SystemConnectionString", "DbSystem")
            End Get
            Set(value As String)
                SetValue("SystemConnectionString", value)
            End Set
        End Property
        Public Property PassConnectionString As String
            Get
                Return ConnectionFor("PassConnectionString", "DbPass")
            End Get
            Set(value As String)
                SetValue("PassConnectionString", value)
            End Set
        End Property
        Public Property EstuderConnectionString As String
            Get
                Return ConnectionFor("EstuderConnectionString", "DbEstuder")
            End Get
            Set(value As String)
                SetValue("EstuderConnectionString", value)
            End Set
        End Property
        ''' <summary>The eBook (books) database is the system database.</summary>
        Public Property CONN_STRING_BOOK As String
            Get
                Return SystemConnectionString
            End Get
            Set(value As String)
                SystemConnectionString = value
            End Set
        End Property
        Public Property CONN_STRING_PASS As String
            Get
                Return PassConnectionString
            End Get
            Set(value As String)
                PassConnectionString = value
            End Set
        End Property
        Public Property CONN_STRING_SIST As String
            Get
                Return EstuderConnectionString
            End Get
            Set(value As String)
                EstuderConnectionString = value
            End Set
        End Property
        Public Property LicenseCode As String
            Get
                Return GetValue("LicenseCode")
            End Get
            Set(value As String)
                SetValue("LicenseCode", value)
            End Set
        End Property
        Public Property LicenseSerial As String
            Get
                Return GetValue("LicenseSerial")
            End Get
            Set(value As String)
                SetValue("LicenseSerial", value)
            End Set
        End Property
        ''' <summary>The licence object of the project in use (set with the project, not kept in the file).</summary>
        Public Property LicenseObjectId As Integer
        Public Property ProjectCode As String
            Get
                Return GetValue("ProjectCode")
            End Get
            Set(value As String)
                SetValue("ProjectCode", value)
            End Set
        End Property
        Public Property ProjectName As String
            Get
                Return GetValue("ProjectName")
            End Get
            Set(value As String)
                SetValue("ProjectName", value)
            End Set
        End Property
        Public Property CLAVE_SISTEMA As String
            Get
                Return GetValue("CLAVE_SISTEMA")
            End Get
            Set(value As String)
                SetValue("CLAVE_SISTEMA", value)
            End Set
        End Property

        ''' <summary>Builds the DataSet schema of the file: table Config, one string column a key.</summary>
        Public Sub LoadXMLSchema()
            m_Schema = New DataSet(ConfigName)
            Dim t = m_Schema.Tables.Add("Config")
            For Each k In Keys
                t.Columns.Add(k, GetType(String))
            Next
        End Sub

        Public Sub Save()
            If m_Schema Is Nothing Then LoadXMLSchema()
            Dim t = m_Schema.Tables("Config")
            t.Rows.Clear()
            Dim r = t.NewRow()
            For Each k In Keys
                r(k) = GetValue(k)
            Next
            t.Rows.Add(r)
            Directory.CreateDirectory(ConfigPath)
            m_Schema.WriteXml(FullFileName)
        End Sub

        Public Sub Read()
            If m_Schema Is Nothing Then LoadXMLSchema()
            m_Schema.Clear()
            m_Schema.ReadXml(FullFileName)
            Dim t = m_Schema.Tables("Config")
            If t Is Nothing OrElse t.Rows.Count = 0 Then Return
            For Each k In Keys
                If t.Columns.Contains(k) Then SetValue(k, If(t.Rows(0)(k) Is DBNull.Value, "", CStr(t.Rows(0)(k))))
            Next
        End Sub

        ''' <summary>True when every configured database (system, password, Estuder) opens.</summary>
        Public Function VerifyConnectionToDatabases() As Boolean
            For Each cs In {SystemConnectionString, PassConnectionString, EstuderConnectionString}
                If cs <> "" AndAlso Not DataAccess.SqlHelper.VerifyDatabaseConnection(cs) Then Return False
            Next
            Return SystemConnectionString <> ""
        End Function
    End Class
End Namespace
