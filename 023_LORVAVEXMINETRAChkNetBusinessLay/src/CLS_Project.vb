' Runs the long setup workflows for a project's three databases (passwords, estuder and ebook):
' checking an existing project, creating the databases for an import, creating a new project, and
' copying one project into another. Every workflow reports to the same ProgressRow, a single row
' the constructor adds to ProgressTable, and calls Application.DoEvents so a window bound to it
' can repaint during the synchronous work. VerifyProjectDatabases can resume partway through by
' means of Step, and PerformStep also sends its progress over namedPipeClientStream when a caller
' has set one. ImportLibrary writes one result per database into ImportLibraryProgressTable, whose
' three rows FillImportLibraryTable builds. The database work is done by a business-layer class
' that is also named CLS_Project, and this file always refers to it by its full namespace.
Option Strict On
Option Explicit On

Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.DataAccess.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports EstuderEntityObjects = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Public Class CLS_Project
    ''' <summary>
    ''' The one progress table that every workflow writes to; it is also handed to the internal-book
    ''' verifier and the assembly check so they can report into the same view.
    ''' </summary>
    Private m_ProgressTable As ProgressTableDataTable
    ''' <summary>
    ''' The single row inside m_ProgressTable that holds Minimum, Maximum, Value and Message for
    ''' every workflow; each workflow sets its own Maximum, but none resets Value.
    ''' </summary>
    Private m_ProgressRow As ProgressTableRow
    ''' <summary>
    ''' Holds one row for each database that ImportLibrary creates (steps 1 to 3), each with a
    ''' message and a success flag.
    ''' </summary>
    Private m_ImportLibraryProgressTable As StepProgressTableDataTable
    ''' <summary>
    ''' The step from which VerifyProjectDatabases resumes; blocks numbered below it are skipped. It
    ''' starts at 0, so on a new instance every step runs.
    ''' </summary>
    Private m_Step As Integer

    ''' <summary>
    ''' Replacing the table after construction does not move ProgressRow, which stays in the table
    ''' the constructor built.
    ''' </summary>
    Public Property ProgressTable As ProgressTableDataTable
        Get
            Return m_ProgressTable
        End Get
        Set(ByVal value As ProgressTableDataTable)
            m_ProgressTable = value
        End Set
    End Property

    Public Property ProgressRow As ProgressTableRow
        Get
            Return m_ProgressRow
        End Get
        Set(ByVal value As ProgressTableRow)
            m_ProgressRow = value
        End Set
    End Property

    Public Property ImportLibraryProgressTable As StepProgressTableDataTable
        Get
            Return m_ImportLibraryProgressTable
        End Get
        Set(ByVal value As StepProgressTableDataTable)
            m_ImportLibraryProgressTable = value
        End Set
    End Property

    ''' <summary>
    ''' Public so that a caller can set the resume point; PerformStep advances it after each
    ''' finished step, and a step that throws leaves it unchanged.
    ''' </summary>
    Public Property [Step] As Integer
        Get
            Return m_Step
        End Get
        Set(ByVal value As Integer)
            m_Step = value
        End Set
    End Property

    ''' <summary>
    ''' Optional; when it is set, PerformStep writes progress values to it. Nothing in this class
    ''' opens or closes it.
    ''' </summary>
    Public Property namedPipeClientStream As IO.Pipes.NamedPipeClientStream

    ''' <summary>
    ''' On a new instance ProgressTable is still Nothing, so this check always creates a fresh
    ''' table. The row is added before any workflow runs so that bound views show it at once.
    ''' Maximum 11 is later replaced by each workflow (140, 17 or 16).
    ''' </summary>
    Public Sub New()
        If ProgressTable Is Nothing Then ProgressTable = New ProgressTableDataTable
        ProgressRow = ProgressTable.NewProgressTableRow
        ProgressRow.Maximum = 11
        ProgressRow.Minimum = 0
        ProgressRow.Value = 0
        ProgressRow.Message = ""
        ProgressTable.Rows.Add(ProgressRow)

        FillImportLibraryTable()

    End Sub

    ''' <summary>
    ''' Checks the project record, builds its connection object through the business-layer class,
    ''' then hands over to the overload, which shows its own numbered messages. A Nothing project,
    ''' or an Id of zero or less, throws before any database is touched.
    ''' </summary>
    Public Function VerifyProjectDatabases(Project As CLS_ProjectInfo) As Boolean

        SendStepMessage("Paso 1: Primero verificamos que la configuración del proyecto esté llena...")
        If Project Is Nothing OrElse Project.Id <= 0 Then
            Throw New Exception("No ha especificado una configuración válida de proyecto.")
        End If

        SendStepMessage("Paso 2: Obtenemos el objeto tipo config99 que contiene los strings de conexión...")
        Application.DoEvents()
        Dim nConnectionObject As CLS_Config99 = New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project)

        Return VerifyProjectDatabases(nConnectionObject)

    End Function

    ''' <summary>
    ''' Runs 14 checks in a fixed order, each guarded by [Step] &lt;= nCurrentStep so that a call
    ''' can resume where an earlier call stopped. Maximum is 140 because PerformStep adds 10 per
    ''' step. Example: on a fresh instance steps 1 and 2 finish and leave Step = 2, then step 3
    ''' throws; a second call skips step 1, repeats step 2 (messages only) and retries step 3.
    ''' Returns True once all steps have run or been skipped; failures throw.
    ''' </summary>
    Public Function VerifyProjectDatabases(ConnectionObject As CLS_Config99) As Boolean

        Dim nTotalSteps As Integer = 14
        ProgressRow.Maximum = nTotalSteps * 10

        ' A full run leaves Step at 14 or 15, so this reset makes the next call start over from
        ' step 1 instead of skipping every block.
        If [Step] >= nTotalSteps Then
            [Step] = 1
        End If

        ' nCurrentStep numbers each block below; a block runs only while Step has not passed its
        ' number.
        Dim nCurrentStep As Integer = 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Primero verificamos que la configuración del proyecto esté llena...")
            PerformStep()
        End If

        nCurrentStep += 1
        ' Created outside the guarded block because later steps use it even when step 2 is skipped
        ' on a resume.
        Dim nProject As New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Obtenemos el objeto tipo config99 que contiene los strings de conexión...")
            Application.DoEvents()
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos que tengamos acceso a las bases de datos...")
            ' A failed connection throws before PerformStep is reached, so Step is not advanced
            ' and a retry comes back to this check.
            If ConnectionObject.VerifyConnectionToDatabases() = False Then
                Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
            End If
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Guardamos la configuración en el archivo lorvavex.sys...")
            ' Replaces the process-wide CONFIG with this project's connections. The backup in the
            ' next step reads CONFIG, so this must come first; a call that resumes past this step
            ' relies on CONFIG already having been set.
            CONFIG = ConnectionObject
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            Try
                SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Generar el respaldo de la base de datos actual...")
                Application.DoEvents()
                Dim nConfigInfo As EstuderEntityObjects.CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                ' The backup runs only when the stored client configuration asks for backup
                ' notification; a missing configuration skips it.
                If nConfigInfo IsNot Nothing AndAlso nConfigInfo.BackupNotification Then
                    ' The backup receives the global CONFIG set in step 4, not ConnectionObject
                    ' directly.
                    nProject.BackupProject(CONFIG)
                End If
            Catch ex As Exception

            End Try
            ' Any error from reading the configuration or from the backup is swallowed above, so
            ' this step always counts as done and verification continues.
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Primero se verifica la estructura de la base de datos ebook...")
            nProject.VerifyEbookDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos la estructura de la base de datos del estuder...")
            nProject.VerifyEstuderDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos los permisivos del ciclo de firmas...")
            Dim CicloFirmasBAL As New CLS_CicloDeFirmasBAL
            CicloFirmasBAL.VerificaPermisivoCicloFirmas()
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos los permisivos del integrador...")
            Dim _FacturacionElectronicaIntegradorBal As New CLS_IntegratorConfig_BAL
            _FacturacionElectronicaIntegradorBal.VerifyIntegratorPermits()
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos la estructura de la base de datos de Passwords...")
            nProject.VerifyPasswordsDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos la estructura de los books internos...                ")
            ' Looks up the LORVAVEX login only when no user is loaded yet; unlike CreateProject,
            ' there is no fallback to the first user here.
            If gUsuario Is Nothing Then gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
            Dim nBookTableInstaller As New CLS_InternalBook_StructVerification
            ' Shares this instance's progress table so that the verifier reports into the same
            ' view.
            nBookTableInstaller.ProgressTable = m_ProgressTable
            nBookTableInstaller.ExecuteBookVerification()

            Dim CicloDocDevueltoBal As New CLS_CicloDocDevueltoBAL
            CicloDocDevueltoBal.VerifyDefaultTrigger()
            CicloDocDevueltoBal.DeleteFieldsIfExists()
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Ejecución final del chavo...")
            nProject.FinaleBookVerificationStruct(ConnectionObject.SystemConnectionString)
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Verificamos la estructura de los programas predefinidos instalados en el proyecto...")
            ' The assembly check receives the same progress table so that it can report its own
            ' progress.
            CLS_AppExtAssemblyInfo.VerifyInstalledAssemblies(m_ProgressTable)
            PerformStep()
        End If

        nCurrentStep += 1
        If [Step] <= nCurrentStep Then
            SendStepMessage($"Paso {nCurrentStep}/{nTotalSteps}: Guardamos la version del programa en la base de datos local...")
            Dim nProductInfo As New CLS_ProductInfo
            ' Unlike CreateProject, no version value is set on the product information before it
            ' is saved.
            nProductInfo.Save()
            PerformStep()
        End If

        nCurrentStep += 1

        Return True

    End Function

    ''' <summary>
    ''' Builds the three rows that ImportLibrary updates, numbered 1 to 3 in the order passwords,
    ''' estuder, ebook; UpdateStepStatus finds the rows by these numbers. It runs from the
    ''' constructor, so each instance gets the rows once. Errors are written to the console and
    ''' rethrown with the method name in the message.
    ''' </summary>
    Private Sub FillImportLibraryTable()
        Try
            If ImportLibraryProgressTable Is Nothing Then ImportLibraryProgressTable = New StepProgressTableDataTable
            Dim nImportProgressTableRowStep1 As StepProgressTableRow
            nImportProgressTableRowStep1 = ImportLibraryProgressTable.NewStepProgressTableRow
            nImportProgressTableRowStep1._Step = 1
            nImportProgressTableRowStep1.StepDescription = "Creación de la base de datos de passwords."
            ImportLibraryProgressTable.Rows.Add(nImportProgressTableRowStep1)

            nImportProgressTableRowStep1 = ImportLibraryProgressTable.NewStepProgressTableRow
            nImportProgressTableRowStep1._Step = 2
            nImportProgressTableRowStep1.StepDescription = "Creación de la base de datos de estuder."
            ImportLibraryProgressTable.Rows.Add(nImportProgressTableRowStep1)

            nImportProgressTableRowStep1 = ImportLibraryProgressTable.NewStepProgressTableRow
            nImportProgressTableRowStep1._Step = 3
            nImportProgressTableRowStep1.StepDescription = "Creación de la base de datos de ebook."
            ImportLibraryProgressTable.Rows.Add(nImportProgressTableRowStep1)

        Catch ex As Exception
            Dim nMessage As String = String.Format("CLS_Project.FillImportLibraryTable: {0}", ex.Message)
            Console.WriteLine(nMessage)
            Throw New Exception(nMessage)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the three databases for a project after checking its configuration, recording each
    ''' outcome in ImportLibraryProgressTable. It returns False only when ConfigurationIsValid
    ''' rejects the settings, in which case nothing is created. Otherwise it returns True even if
    ''' some or all creations failed, so callers must read the step rows to learn the results.
    ''' </summary>
    Public Function ImportLibrary(nProject As CLS_ProjectInfo, WindowsAuth As Boolean) As Boolean
        Dim nProjectBal As New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        If nProjectBal.ConfigurationIsValid(nProject, WindowsAuth) Then
            ' Each database has its own Try, so a failure becomes that row's message and the next
            ' database is still attempted.
            Try
                nProjectBal.CreatePassDatabase(nProject)
                UpdateStepStatus(1, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(1, ex.Message, False)
            End Try

            Try
                nProjectBal.CreateEstuderDatabase(nProject)
                UpdateStepStatus(2, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(2, ex.Message, False)
            End Try

            Try
                nProjectBal.CreateEbookDatabase(nProject)
                UpdateStepStatus(3, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(3, ex.Message, False)
            End Try

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Finds the step row by number with a DataTable.Select filter and writes the message and
    ''' result into it. A number with no matching row is ignored silently, and the function always
    ''' returns True. Example: UpdateStepStatus(2, "Listo", True) filters on "Step = 2" and marks
    ''' the estuder row as successful.
    ''' </summary>
    Private Function UpdateStepStatus([Step] As Integer, Message As String, Result As Boolean) As Boolean
        Dim nImportProgressRow As StepProgressTableRow()
        nImportProgressRow = CType(ImportLibraryProgressTable.Select(String.Format("Step = {0}", [Step]), "", DataViewRowState.CurrentRows), StepProgressTableRow())
        If nImportProgressRow IsNot Nothing AndAlso nImportProgressRow.Length > 0 Then
            Dim nRow As StepProgressTableRow = nImportProgressRow(0)
            nRow.StepMessage = Message
            nRow.StepResult = Result
        End If

        ' Lets a bound grid repaint after each database, since ImportLibrary runs synchronously.
        Application.DoEvents()

        Return True

    End Function

    ''' <summary>
    ''' Builds a new project in 17 steps, each adding one unit of progress (Maximum 17). Each
    ''' database is created when its flag is set; otherwise only its schema is verified. The
    ''' settings file is saved before the scripts that read its connection strings, and saved again
    ''' once the license server has assigned the project id. Any failure stops the sequence and
    ''' rethrows with the method name as a prefix; steps already done are not undone.
    ''' </summary>
    Public Function CreateProject(LicenseInfo As CLS_LicenseInfo, Project As CLS_ProjectInfo,
                                  CreatePassDatabase As Boolean, CreateEstuderDatabase As Boolean, CreateEbookDatabase As Boolean,
                                  LicenseServiceProxy As CLS_LicenseServiceProxy, WindowsAuth As Boolean) As Boolean

        Try

            ProgressRow.Maximum = 17
            ProgressRow.Message = "Paso 1: Primero verificamos que la configuración del proyecto esté llena..."
            Application.DoEvents()
            If Project Is Nothing Then
                Throw New Exception("No ha especificado una configuración válida de proyecto.")
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 2: Validamos la configuracion..."
            Application.DoEvents()
            Dim nProject As New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If nProject.ConfigurationIsValid(Project, WindowsAuth) = False Then
                Throw New Exception("La configuración del proyeto no es válida.")
            End If
            ProgressRow.Value += 1


            If CreatePassDatabase Then
                ProgressRow.Message = "Paso 3: Creamos la base de datos de passwords..."
                Application.DoEvents()
                ' A False result throws here, and an exception raised by the call itself also
                ' reaches the outer Catch.
                If nProject.CreatePassDatabase(Project) = False Then
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If
            Else
                ProgressRow.Message = "Paso 3: verificamos la base de datos de passwords..."
                Application.DoEvents()
                nProject.VerifyPasswordsDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1


            If CreateEstuderDatabase Then
                ProgressRow.Message = "Paso 4: Creamos la base de datos de estuder..."
                Application.DoEvents()
                If nProject.CreateEstuderDatabase(Project) = False Then
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If
            Else
                ProgressRow.Message = "Paso 4: Verificamos la base de datos de estuder..."
                Application.DoEvents()
                nProject.VerifyEstuderDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1

            If CreateEbookDatabase Then
                ProgressRow.Message = "Paso 5: Creamos la base de datos de ebook..."
                Application.DoEvents()
                If nProject.CreateEbookDatabase(Project) = False Then
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If
            Else
                ProgressRow.Message = "Paso 5: Verificamos la base de datos de ebook..."
                Application.DoEvents()
                nProject.VerifyEbookDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 6: Guardamos la configuración del LORVAVEX.Sys..."
            Application.DoEvents()
            ' From here on CONFIG holds the new project's connections. Steps 7 to 11 take their
            ' connection strings from it, so this step must stay before them.
            CONFIG = nProject.GetConnectionStringsObject(Project)
            CONFIG.LoadXMLSchema()
            CONFIG.Save()
            CONFIG.Read()
            ProgressRow.Value += 1

            Application.DoEvents()
            ProgressRow.Message = "Paso 7: Ejecutamos los scripts especificos de ebook..."
            Application.DoEvents()
            nProject.EbookDatabaseVerification(CONFIG.SystemConnectionString)
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 8: Ejecutamos los scripts especificos de estuder..."
            Application.DoEvents()
            nProject.EstuderDatabaseVerification(CONFIG.EstuderConnectionString)
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 9: Ejecutamos los scripts especificos de passwords..."
            Application.DoEvents()
            nProject.PassDatabaseVerification(CONFIG.PassConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 10: Verificamos la estructura de los books internos...                "
            Application.DoEvents()
            gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
            ' Falls back to the first user when the LORVAVEX login is missing. With no users
            ' at all, the project cannot be created, because the book verification below needs
            ' gUsuario.
            If gUsuario Is Nothing Then gUsuario = CLS_USUARIO.GetFirstUser()
            If gUsuario Is Nothing Then
                Throw New Exception("No existe un usuario para poder hacer las operaciones.")
            End If
            Dim nBookTableInstaller As New CLS_InternalBook_StructVerification
            nBookTableInstaller.ProgressTable = m_ProgressTable
            nBookTableInstaller.ExecuteBookVerification()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 11: Ejecutamos el script final de ebook..."
            Application.DoEvents()
            nProject.FinaleBookVerificationStruct(CONFIG.SystemConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 12: Verificamos los permisivos del ciclo de firmas..."
            Dim CicloFirmasBAL As New CLS_CicloDeFirmasBAL
            CicloFirmasBAL.VerificaPermisivoCicloFirmas()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 13: Verificamos los permisivos del integrador..."
            Dim _FacturacionElectronicaIntegradorBal As New CLS_IntegratorConfig_BAL
            _FacturacionElectronicaIntegradorBal.VerifyIntegratorPermits()
            ProgressRow.Value += 1



            ProgressRow.Message = "Paso 14: Se crea la informacion de proyecto en servidor de licencias..."
            Application.DoEvents()
            ' The id from the license server is written onto the caller's Project object, and step
            ' 15 then stores it as ProjectCode.
            Project.Id = LicenseServiceProxy.CreateProject(Project)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 15: Volvemos a guardar el LorvavexSys con el id del proyecto..."
            Application.DoEvents()
            ' CONFIG was first saved in step 6 without this id; this second save adds it to the
            ' settings file.
            CONFIG.ProjectCode = CStr(Project.Id)
            CONFIG.Save()
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 16: Replicamos la información de licenciamiento de manera local..."
            Application.DoEvents()
            nProject.SaveLicenseToLocalServer(Project, LicenseInfo)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 17: Guardamos la información del producto..."
            Application.DoEvents()
            Dim nProductInfoBal As New CLS_ProductInfo
            Dim nProductInfo As EstuderEntityObjects.CLS_ProductInfo = nProductInfoBal.GetEntityObject
            If nProductInfo Is Nothing Then nProductInfo = New EstuderEntityObjects.CLS_ProductInfo
            ' The stored version is a fixed literal rather than a value read from the running
            ' program.
            nProductInfo.EstuderVersion = "5.2.7.2"
            nProductInfoBal.Save(nProductInfo)

            ProgressRow.Value += 1

            Return True

        Catch ex As Exception
            ' Only the message is carried on, with the method name in front, so an error "X"
            ' surfaces as "CLS_Project.CreateProject: X". The catch also covers errors raised
            ' while updating progress.
            Dim nMessage As String = String.Format("CLS_Project.CreateProject: {0}", ex.Message)
            Console.WriteLine(nMessage)
            Throw New Exception(nMessage)
        End Try

    End Function

    ''' <summary>
    ''' Copies the source project's three databases to the target's server settings and then
    ''' prepares the target as a new project, in 16 steps. Source connectivity and target
    ''' configuration are both checked before any copy starts. Returns the id the license server
    ''' assigns to the target project; that id only goes to the return value and is not written onto
    ''' TargetProjectInfo or CONFIG here. Any failure throws with "CLS_Project.CopyProject:" as a
    ''' prefix, and databases already copied remain.
    ''' </summary>
    Public Function CopyProject(LicenseInfo As CLS_LicenseInfo, SourceProjectInfo As CLS_ProjectInfo, TargetProjectInfo As CLS_ProjectInfo, LicenseServiceProxy As CLS_LicenseServiceProxy, WindowsAuth As Boolean) As Integer

        Try

            ProgressRow.Maximum = 16

            ProgressRow.Message = "Paso 1: Validando la configuración del proyecto origen..."
            Application.DoEvents()
            If SourceProjectInfo Is Nothing Then
                Throw New Exception("No ha especificado una configuración válida de proyecto origen.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 2: Validando la configuración del proyecto destino..."
            Application.DoEvents()
            If TargetProjectInfo Is Nothing Then
                Throw New Exception("No ha especificado una configuración válida de proyecto destino.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 3: Validando la conexión a la base de datos de origen..."
            Application.DoEvents()
            Dim nProject As New Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If nProject.VerifyConnectionToProjectDatabases(SourceProjectInfo) = False Then
                Throw New Exception("No es posible conectarse a las bases de datos que desea copiar.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 4: Validando la configuración del proyecto destino."
            Application.DoEvents()
            If nProject.ConfigurationIsValid(TargetProjectInfo, WindowsAuth) = False Then
                Throw New Exception("La configuración del proyeto destino no es válida.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 5: Copiando la base de datos de password..."
            Application.DoEvents()
            Dim nSMO As New CLS_SMO
            ' Each copy pairs the server, user, password and database name of the source with
            ' those of the target. A False result throws, so once one database fails, the later
            ' ones are not copied.
            If nSMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.PasswordServer, SourceProjectInfo.PasswordUser, SourceProjectInfo.PasswordPassword, SourceProjectInfo.PasswordDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.PasswordServer, TargetProjectInfo.PasswordUser, TargetProjectInfo.PasswordPassword, TargetProjectInfo.PasswordDatabase)) = False Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de password no pudo ser copiada.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 6: Copiando la base de datos de estuder..."
            Application.DoEvents()
            If nSMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EstuderServer, SourceProjectInfo.EstuderUser, SourceProjectInfo.EstuderPassword, SourceProjectInfo.EstuderDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EstuderServer, TargetProjectInfo.EstuderUser, TargetProjectInfo.EstuderPassword, TargetProjectInfo.EstuderDatabase)) = False Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de estuder no pudo ser copiada.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 7: Copiando la bae de datos de ebook..."
            Application.DoEvents()
            If nSMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EbookServer, SourceProjectInfo.EbookUser, SourceProjectInfo.EbookPassword, SourceProjectInfo.EbookDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EbookServer, TargetProjectInfo.EbookUser, TargetProjectInfo.EbookPassword, TargetProjectInfo.EbookDatabase)) = False Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de ebook no pudo ser copiada.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 8: Guardamos la configuración del LORVAVEX.Sys..."
            Application.DoEvents()
            ' CONFIG switches to the target project's connections, so steps 9 to 13 act on the
            ' copied databases and not on the source.
            CONFIG = nProject.GetConnectionStringsObject(TargetProjectInfo)
            CONFIG.LoadXMLSchema()
            CONFIG.Save()
            CONFIG.Read()
            ProgressRow.Value += 1

            Application.DoEvents()
            ProgressRow.Message = "Paso 9: Ejecutamos los scripts especificos de ebook..."
            Application.DoEvents()
            nProject.EbookDatabaseVerification(CONFIG.SystemConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 10: Ejecutamos los scripts especificos de estuder..."
            Application.DoEvents()
            nProject.EstuderDatabaseVerification(CONFIG.EstuderConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 11: Ejecutamos los scripts especificos de passwords..."
            Application.DoEvents()
            nProject.PassDatabaseVerification(CONFIG.PassConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 12: Verificamos la estructura de los books internos...                "
            Application.DoEvents()
            ' As in CreateProject, the first user is used when this login is missing.
            gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
            If gUsuario Is Nothing Then gUsuario = CLS_USUARIO.GetFirstUser()
            Dim nBookTableInstaller As New CLS_InternalBook_StructVerification
            nBookTableInstaller.ProgressTable = m_ProgressTable
            nBookTableInstaller.ExecuteBookVerification()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 13: Ejecutamos los scripts finales de ebook..."
            Application.DoEvents()
            nProject.FinaleBookVerificationStruct(CONFIG.SystemConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 14: Guardamos la version del programa en la base de datos local..."
            Application.DoEvents()
            Dim nProductInfo As New CLS_ProductInfo
            nProductInfo.Save()
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 15: Se crea la informacion de proyecto en servidor de licencias..."
            Application.DoEvents()
            ' The target project info is registered with the license server before the license is
            ' replicated locally in the next step.
            Dim nProjectId As Integer = LicenseServiceProxy.CreateProject(TargetProjectInfo)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 16: Replicamos la información de licenciamiento de manera local..."
            Application.DoEvents()
            nProject.SaveLicenseToLocalServer(TargetProjectInfo, LicenseInfo)
            ProgressRow.Value += 1


            Return nProjectId

        Catch ex As Exception
            Dim nMessage As String = String.Format("CLS_Project.CopyProject: {0}", ex.Message)
            Console.WriteLine(nMessage)
            Throw New Exception(nMessage)
        End Try

    End Function

    ''' <summary>
    ''' Adds 10 per step to match the Maximum of 14 × 10 = 140 set by VerifyProjectDatabases, and
    ''' advances Step so that a later call resumes after this step. Example: starting from Value 0,
    ''' the third finished step leaves Value at 30 and, when a pipe is set, sends "[PROGRESS]30".
    ''' Only VerifyProjectDatabases calls it.
    ''' </summary>
    Private Sub PerformStep()
        ProgressRow.Value += 10
        [Step] += 1
        Application.DoEvents()
        If namedPipeClientStream IsNot Nothing Then
            SendMessagePipe("[PROGRESS]" & ProgressRow.Value.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Changes only the text shown in the progress row; nothing is sent over the pipe, so a pipe
    ''' reader receives only progress numbers.
    ''' </summary>
    Private Sub SendStepMessage(Message As String)
        ProgressRow.Message = Message
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Writes the text as ASCII bytes, with no terminator or length prefix; any character outside
    ''' ASCII becomes '?'. Only PerformStep calls it, and it checks first that the pipe is set.
    ''' </summary>
    Private Sub SendMessagePipe(Message As String)
        Dim nMessage As Byte()
        nMessage = System.Text.Encoding.ASCII.GetBytes(Message)
        namedPipeClientStream.Write(nMessage, 0, nMessage.Length)
    End Sub

End Class
