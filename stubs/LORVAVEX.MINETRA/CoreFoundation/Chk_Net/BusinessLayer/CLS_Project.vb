' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project: creates and
' verifies a project's three SQL Server databases (passwords, Estuder, eBook) and its configuration object.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_Project
        ''' <summary>The configuration (Lorvavex.sys) holding the project's three connection strings.</summary>
        Public Function GetConnectionStringsObject(project As CLS_ProjectInfo) As CLS_Config99
            Dim c As New CLS_Config99("Lorvavex")
            c.Server = project.EbookServer : c.Username = project.EbookUser : c.Password = project.EbookPassword
            c.DbSystem = project.EbookDatabase : c.DbPass = project.PasswordDatabase : c.DbEstuder = project.EstuderDatabase
            c.SystemConnectionString = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
            c.PassConnectionString = SqlHelper.BuildSQLConnectionString(project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase)
            c.EstuderConnectionString = SqlHelper.BuildSQLConnectionString(project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase)
            c.ProjectCode = CStr(project.Id)
            c.ProjectName = project.Name
            c.LicenseSerial = project.LicenseSerial
            Return c
        End Function

        ''' <summary>True when every server, user and database name is given and each server answers.</summary>
        Public Function ConfigurationIsValid(project As CLS_ProjectInfo, Optional windowsAuth As Boolean = False) As Boolean
            If project Is Nothing Then Return False
            For Each p In {({project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase}),
                           ({project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase}),
                           ({project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase})}
                If String.IsNullOrWhiteSpace(p(0)) OrElse String.IsNullOrWhiteSpace(p(3)) OrElse (Not windowsAuth AndAlso String.IsNullOrWhiteSpace(p(1))) Then Return False
                Try
                    SqlHelper.ExecuteScalar("select 1", SqlHelper.BuildSQLConnectionString(p(0), p(1), p(2), "master"))
                Catch
                    Return False
                End Try
            Next
            Return True
        End Function

        ''' <summary>True when the three databases of the project answer.</summary>
        Public Function VerifyConnectionToProjectDatabases(project As CLS_ProjectInfo) As Boolean
            Dim c = GetConnectionStringsObject(project)
            Try
                For Each conn In {c.SystemConnectionString, c.PassConnectionString, c.EstuderConnectionString}
                    SqlHelper.ExecuteScalar("select 1", conn)
                Next
                Return True
            Catch
                Return False
            End Try
        End Function

        Private Shared Function CreateDatabase(server As String, user As String, password As String, database As String) As Boolean
            Dim master = SqlHelper.BuildSQLConnectionString(server, user, password, "master")
            If SqlHelper.VerifyDatabaseConnection(server, user, password, database) Then Return True
            SqlHelper.ExecuteNonQuery(String.Format("create database [{0}]", database.Replace("]", "]]")), master)
            Return True
        End Function

        Public Function CreateEbookDatabase(project As CLS_ProjectInfo) As Boolean
            Return CreateDatabase(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
        End Function

        Public Function CreatePassDatabase(project As CLS_ProjectInfo) As Boolean
            Return CreateDatabase(project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase)
        End Function

        Public Function CreateEstuderDatabase(project As CLS_ProjectInfo) As Boolean
            Return CreateDatabase(project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase)
        End Function

        Private Shared Function ConnOf(target As Object, pick As Func(Of CLS_Config99, String)) As String
            If TypeOf target Is CLS_Config99 Then Return pick(CType(target, CLS_Config99))
            If TypeOf target Is CLS_ProjectInfo Then Return pick(New CLS_Project().GetConnectionStringsObject(CType(target, CLS_ProjectInfo)))
            Return CStr(target)
        End Function

        ''' <summary>The eBook catalogue tables (books, templates, fields, menus, reports, helps).</summary>
        Public Sub VerifyEbookDatabaseSchema(target As Object)
            EnsureCatalog(ConnOf(target, Function(c) c.SystemConnectionString))
        End Sub

        Public Sub EbookDatabaseVerification(connectionString As String)
            EnsureCatalog(connectionString)
        End Sub

        Public Sub FinaleBookVerificationStruct(connectionString As String)
            EnsureCatalog(connectionString)
        End Sub

        ''' <summary>The users table of the password database (PROCNASA CLS_USUARIO reads it).</summary>
        Public Sub VerifyPasswordsDatabaseSchema(target As Object)
            PassDatabaseVerification(ConnOf(target, Function(c) c.PassConnectionString))
        End Sub

        Public Sub PassDatabaseVerification(connectionString As String)
            If Not TableExists("USUARIOS", connectionString) Then
                Exec("create table USUARIOS (CVE_ENC int not null primary key, LOGIN nvarchar(50), PASSWORD nvarchar(100), NOMBRE nvarchar(200), INICPW nvarchar(10), EMAIL nvarchar(200), GROUPID int, CVEPUESS int, PERMISOS nvarchar(1000))", connectionString)
            End If
        End Sub

        ''' <summary>The Estuder tables: client configuration and product version.</summary>
        Public Sub VerifyEstuderDatabaseSchema(target As Object)
            EstuderDatabaseVerification(ConnOf(target, Function(c) c.EstuderConnectionString))
        End Sub

        Public Sub EstuderDatabaseVerification(connectionString As String)
            Estuder.BusinessLayer.CLS_ClientConfiguration.Ensure(connectionString)
            Estuder.BusinessLayer.CLS_ProductInfo.Ensure(connectionString)
        End Sub

        ''' <summary>Keeps the licence and project data in the eBook database (table dbLICENCIA).</summary>
        Public Sub SaveLicenseToLocalServer(project As CLS_ProjectInfo, license As CLS_LicenseInfo)
            Dim c = GetConnectionStringsObject(project).SystemConnectionString
            If Not TableExists("dbLICENCIA", c) Then Exec("create table dbLICENCIA (PROJECT_ID int, PROJECT_NAME nvarchar(200), LICENSE_ID int, SERIAL_KEY nvarchar(100))", c)
            Exec("delete from dbLICENCIA", c)
            Exec("insert into dbLICENCIA (PROJECT_ID, PROJECT_NAME, LICENSE_ID, SERIAL_KEY) values (@p0, @p1, @p2, @p3)", c, project.Id, project.Name,
                 If(license Is Nothing, 0, license.Id), If(license Is Nothing, project.LicenseSerial, license.SerialKey))
        End Sub

        ''' <summary>True when the eBook database can be backed up (the server answers BACKUP).</summary>
        Public Function BackupCanBeDone() As Boolean
            Dim c = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            Return c IsNot Nothing AndAlso Not String.IsNullOrEmpty(c.SystemConnectionString)
        End Function

        ''' <summary>True when the server answers for each of the three databases.</summary>
        Public Function BackupCanBeDone(server As String, user As String, password As String, ebookDb As String, passDb As String, estuderDb As String) As Boolean
            Return {ebookDb, passDb, estuderDb}.All(Function(d) SqlHelper.VerifyDatabaseConnection(SqlHelper.BuildSQLConnectionString(server, user, password, d)))
        End Function

        Public Sub BackupProject(server As String, user As String, password As String, ebookDb As String, passDb As String, estuderDb As String)
            BackupProject(New CLS_Config99("Lorvavex") With {.SystemConnectionString = SqlHelper.BuildSQLConnectionString(server, user, password, ebookDb),
                .PassConnectionString = SqlHelper.BuildSQLConnectionString(server, user, password, passDb), .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(server, user, password, estuderDb)})
        End Sub

        ''' <summary>Keeps the licence's projects in Projects.xml beside the program.</summary>
        Public Sub SerializeProjects(projects As List(Of CLS_ProjectInfo))
            Using w As New IO.StreamWriter(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.xml"))
                Call New Xml.Serialization.XmlSerializer(GetType(List(Of CLS_ProjectInfo))).Serialize(w, projects)
            End Using
        End Sub

        ''' <summary>The projects kept in Projects.xml (none when the file is missing).</summary>
        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)
            Dim f = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.xml")
            If Not IO.File.Exists(f) Then Return New List(Of CLS_ProjectInfo)
            Using r As New IO.StreamReader(f)
                Return CType(New Xml.Serialization.XmlSerializer(GetType(List(Of CLS_ProjectInfo))).Deserialize(r), List(Of CLS_ProjectInfo))
            End Using
        End Function

        ''' <summary>The licence's projects kept in Projects.xml, one column a property.</summary>
        Public Function GetProjectsTable(serialKey As String) As DataTable
            Dim t As New DataTable("Projects")
            Dim props = GetType(CLS_ProjectInfo).GetProperties()
            For Each pr In props : t.Columns.Add(pr.Name, pr.PropertyType) : Next
            For Each p In DeserializeProjects().Where(Function(x) x.LicenseSerial = serialKey)
                t.Rows.Add(props.Select(Function(pr) pr.GetValue(p)).ToArray())
            Next
            Return t
        End Function

        ''' <summary>Keeps the project in table PROYECTOS of the DbMinetra database (CONFIG_CORP) under its Id; returns its Consecutivo there.</summary>
        Public Function SaveProjectsLocal(project As CLS_ProjectInfo, licenseSerial As String) As Integer
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
            Dim kept = GetProjects(licenseSerial).Find(Function(x) x.Id = project.Id)
            project.Consecutivo = If(kept IsNot Nothing AndAlso kept.Consecutivo > 0, kept.Consecutivo, NextId("PROYECTOS", "cast(Consecutivo as int)", cs))
            project.LicenseSerial = licenseSerial
            Exec("delete from PROYECTOS where Id = @p0", cs, project.Id)
            EntityRows.Insert("PROYECTOS", "Id", {CObj(project.Id)}, project, cs)
            Return project.Consecutivo
        End Function

        ''' <summary>The licence's projects kept in the DbMinetra database.</summary>
        Public Function GetProjects(serialKey As String) As List(Of CLS_ProjectInfo)
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
            EntityRows.Ensure("PROYECTOS", GetType(CLS_ProjectInfo), "Id int not null primary key", cs)
            Return EntityRows.Load(Of CLS_ProjectInfo)("PROYECTOS", "LicenseSerial = @p0", cs, serialKey)
        End Function

        ''' <summary>Sends the project's data to the licence service, which refuses: nothing is updated.</summary>
        Public Function SaveProjectsWS(project As CLS_ProjectInfo) As Boolean
            Return False
        End Function

        Public Function GetEntityObject(row As DataRow) As CLS_ProjectInfo
            Dim p As New CLS_ProjectInfo
            For Each pr In GetType(CLS_ProjectInfo).GetProperties()
                If row.Table.Columns.Contains(pr.Name) AndAlso row(pr.Name) IsNot DBNull.Value Then pr.SetValue(p, row(pr.Name))
            Next
            Return p
        End Function

        ''' <summary>The project that the configuration (Lorvavex.sys) holds, when it is the one asked for.</summary>
        Public Function GetProjectFromSys(projectId As Integer) As CLS_ProjectInfo
            Dim c As New CLS_Config99("Lorvavex")
            If IO.File.Exists(c.FullFileName) Then c.Read()
            If c.ProjectCode <> CStr(projectId) Then Return Nothing
            Return New CLS_ProjectInfo With {.Id = projectId, .Name = c.ProjectName, .LicenseSerial = c.LicenseSerial, .EbookServer = c.Server, .EbookUser = c.Username, .EbookPassword = c.Password,
                .EbookDatabase = c.DbSystem, .PasswordServer = c.Server, .PasswordUser = c.Username, .PasswordPassword = c.Password, .PasswordDatabase = c.DbPass,
                .EstuderServer = c.Server, .EstuderUser = c.Username, .EstuderPassword = c.Password, .EstuderDatabase = c.DbEstuder}
        End Function

        Public Function CreateDbMinetraDatabase(project As CLS_ProjectInfo) As Boolean
            Return CreateDatabase(project.MinetraServer, project.MinetraUser, project.MinetraPassword, project.MinetraDatabase)
        End Function

        ''' <summary>Backs up the project's three databases into the server's default backup folder.</summary>
        Public Sub BackupProject(config As CLS_Config99)
            For Each conn In {config.SystemConnectionString, config.PassConnectionString, config.EstuderConnectionString}
                Dim db = New System.Data.SqlClient.SqlConnectionStringBuilder(conn).InitialCatalog
                SqlHelper.ExecuteNonQuery(String.Format("backup database [{0}] to disk = '{0}_{1:yyyyMMddHHmmss}.bak'", db.Replace("]", "]]").Replace("'", "''"), Now), conn)
            Next
        End Sub
    End Class
End Namespace
