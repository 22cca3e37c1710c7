Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Imports LORVAVEX.PROCNASA.Data
Imports System.IO.Pipes
Imports System.Windows.Forms

''' <summary>Esta clase representa la interfaz de usuario con la cual el programa interactua con el coordinador interno de proyectos, por la tanto la tanto interface principal entre el programa y los servidores de administracion de licencia y actualizaciones (Project Coordinator)</summary>
Public Class CLS_Project


#Region "Propiedades"
    Private m_ProgressTable As ProgressTableDataTable
    Private m_ProgressRow As ProgressTableRow
    Private m_ImportLibraryProgressTable As StepProgressTableDataTable
    Private m_Step As Integer


    ''' <summary>Tabla de progeso utilizada por la la barra de progreso en la forma</summary>
    Property ProgressTable() As ProgressTableDataTable
        Get
            Return m_ProgressTable
        End Get
        Set(value As ProgressTableDataTable)
            m_ProgressTable = value
        End Set
    End Property


    ''' <summary>Fila de la tabla de progeso utilizada por la la barra de progreso en la forma</summary>
    Property ProgressRow() As ProgressTableRow
        Get
            Return m_ProgressRow
        End Get
        Set(value As ProgressTableRow)
            m_ProgressRow = value
        End Set
    End Property


    ''' <summary>Establece la tabla de progreso utilizada para mostrar el progreso de creaciòn de un proyecto en la forma</summary>
    Public Property ImportLibraryProgressTable() As StepProgressTableDataTable
        Get
            Return m_ImportLibraryProgressTable
        End Get
        Set(ByVal value As StepProgressTableDataTable)
            m_ImportLibraryProgressTable = value
        End Set
    End Property


    ''' <summary>Indica el paso del proceso de creación del proyecto en el cual se quedó en caso de que sea reanudado por segunda vez</summary>
    Property [Step]() As Integer
        Get
            Return m_Step
        End Get
        Set(ByVal value As Integer)
            m_Step = value
        End Set
    End Property


    ''' <summary>
    ''' When set, PerformStep also reports each new progress value through this pipe. When
    ''' Nothing, progress goes only to ProgressRow.
    ''' </summary>
    Public Property namedPipeClientStream As System.IO.Pipes.NamedPipeClientStream
#End Region

#Region "Constructores"

    ''' <summary>constructor de la clase</summary>
    Sub New()
        'Esta tabla la inicializamos para que si es utilizado desde un programa de window form pueda funcionar al evento progress_Changeed
        If ProgressTable Is Nothing Then
            ' The table is created here so that a form handling the progress-changed event has
            ' something to bind to.
            ProgressTable = New ProgressTableDataTable
        End If

        'Este registro es para el progress bar predeterminado del programa
        ProgressRow = ProgressTable.NewProgressTableRow
        ' The default bar runs from 0 to 11. CreateProject and CopyProject raise the maximum
        ' to 17 and 16 for their own steps.
        ProgressRow.Maximum = 11
        ProgressRow.Minimum = 0
        ProgressRow.Value = 0
        ProgressRow.Message = ""
        ProgressTable.Rows.Add(ProgressRow)

        'Llenamos la tabla de progreso para el proceso de instalación
        FillImportLibraryTable()
    End Sub

#End Region

#Region "Funciones Principales"

    ''' <summary>
    ''' Entry point for a project record. It requires an Id greater than zero and builds the
    ''' connection strings from it before delegating to the overload, which shows its own
    ''' numbered steps after these two messages.
    ''' </summary>
    Public Function VerifyProjectDatabases(ByVal Project As CLS_ProjectInfo) As Boolean
        SendStepMessage("Paso 1: Primero verificamos que la configuración del proyecto esté llena...")

        ' A missing project or an id of zero or less is rejected before any database work.
        If Project Is Nothing OrElse Project.Id <= 0 Then
            Throw New Exception("No ha especificado una configuración válida de proyecto.")
        End If

        SendStepMessage("Paso 2: Obtenemos el objeto tipo config99 que contiene los strings de conexión...")
        Application.DoEvents()

        Dim ConnectionObject As PROCNASA.BusinessLayer.CLS_Config99 = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetConnectionStringsObject(Project)

        Return VerifyProjectDatabases(ConnectionObject)
    End Function


    ''' <summary>Verifica los permisivos de la base de datos para poder hacer los movimientos necesarios</summary>
    ''' <param name="ConnectionObject"></param>
    Public Function VerifyProjectDatabases(ByVal ConnectionObject As PROCNASA.BusinessLayer.CLS_Config99) As Boolean
        ' Step is the resume point. A block runs only while Me.Step <= its number, and
        ' PerformStep raises Step after each block that finishes. A value of 14 or more means
        ' the last run got through, so it starts over from 1. For example, starting from 1, a
        ' throw inside block 6 leaves Step at 6, and the next call skips blocks 1–5 and
        ' resumes at block 6.
        Dim MaxStep As Integer = 14
        If Me.Step >= MaxStep Then
            Me.Step = 1
        End If


        ' Starting from the field's default of 0, Step lags one behind. A throw in block 6
        ' then leaves Step at 5, so the next call also repeats block 5. A clean run from 0
        ' ends with Step at 14 and one from 1 ends at 15. Both cause the reset on the next
        ' call.
        Dim nStep As Integer = 1
        If Me.Step <= nStep Then
            'Estos son los pasos para garantizar la instalación en todos los clientes
            SendStepMessage(String.Format("Paso {0}/{1}: Primero verificamos que la configuración del proyecto esté llena...", nStep, MaxStep))
            PerformStep()
        End If


        nStep = nStep + 1
        Dim ProjectObject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Obtenemos el objeto tipo config99 que contiene los strings de conexión...", nStep, MaxStep))
            Application.DoEvents()
            PerformStep()
        End If

        'Ahora verificamos si la configuración es válida
        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos que tengamos acceso a las bases de datos...", nStep, MaxStep))

            ' A failed connection test throws before PerformStep, so Step is not advanced past
            ' this block.
            If Not ConnectionObject.VerifyConnectionToDatabases() Then
                Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
            End If
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            'Guardamos la configuración en el archivo lorvavex.sys
            SendStepMessage(String.Format("Paso {0}/{1}: Guardamos la configuración en el archivo lorvavex.sys...", nStep, MaxStep))
            ' Block 5 backs up PROCNASA.GLOBAL.CONFIG, so this assignment has to stay ahead of
            ' it. On a resume that starts after block 4, the global keeps whatever it held
            ' before.
            PROCNASA.GLOBAL.CONFIG = ConnectionObject
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            ' Any failure reading the client configuration or making the backup is swallowed,
            ' and PerformStep still runs, so the backup never stops the verification. The
            ' backup is attempted only when the client configuration exists and has
            ' BackupNotification set.
            Try
                SendStepMessage(String.Format("Paso {0}/{1}: Generar el respaldo de la base de datos actual...", nStep, MaxStep))
                Application.DoEvents()
                Dim _estuderconfigFRM As CLS_EstuderConfigurationInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig()
                If _estuderconfigFRM IsNot Nothing AndAlso _estuderconfigFRM.BackupNotification Then
                    ProjectObject.BackupProject(PROCNASA.GLOBAL.CONFIG)
                End If
            Catch ex As Exception
            End Try

            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Primero se verifica la estructura de la base de datos ebook...", nStep, MaxStep))
            ProjectObject.VerifyEbookDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos la estructura de la base de datos del estuder...", nStep, MaxStep))
            ProjectObject.VerifyEstuderDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos los permisivos del ciclo de firmas...", nStep, MaxStep))
            Dim CicloFirmasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL
            CicloFirmasBAL.VerificaPermisivoCicloFirmas()
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos los permisivos del integrador...", nStep, MaxStep))

            Dim IntegratorConfigBAL As New CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_IntegratorConfig_BAL
            IntegratorConfigBAL.VerifyIntegratorPermits()
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos la estructura de la base de datos de Passwords...", nStep, MaxStep))
            ProjectObject.VerifyPasswordsDatabaseSchema(ConnectionObject)
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos la estructura de los books internos...                ", nStep, MaxStep))
            ' The LORVAVEX login is looked up only when no user is loaded yet, so an existing
            ' user is kept. Unlike CreateProject, there is no fallback to the first user here.
            If PROCNASA.GLOBAL.gUsuario Is Nothing Then
                PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
            End If

            'Ahora verificamos la estructura de los books internos
            Dim BookVerificacion As New CoreFoundation.eBook.BusinessLayer.CLS_InternalBook_StructVerification
            ' The internal book verification reports into the same progress table the form is
            ' bound to.
            BookVerificacion.ProgressTable = m_ProgressTable
            BookVerificacion.ExecuteBookVerification()
            Dim CicloDocDevueltoBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDocDevueltoBAL
            CicloDocDevueltoBAL.VerifyDefaultTrigger()
            CicloDocDevueltoBAL.DeleteFieldsIfExists()
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Ejecución final del chavo...", nStep, MaxStep))
            ProjectObject.FinaleBookVerificationStruct(ConnectionObject.SystemConnectionString)
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Verificamos la estructura de los programas predefinidos instalados en el proyecto...", nStep, MaxStep))
            CLS_AppExtAssemblyInfo.VerifyInstalledAssemblies(Me.m_ProgressTable)
            PerformStep()
        End If

        nStep = nStep + 1
        If Me.Step <= nStep Then
            SendStepMessage(String.Format("Paso {0}/{1}: Guardamos la version del programa en la base de datos local...", nStep, MaxStep))
            Dim VersionBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            VersionBAL.Save()
            PerformStep()
        End If

        nStep = nStep + 1
        Return True
    End Function

    ''' <summary>Prepara la tabla de pasos a ser utilizados para la importacion de la Libreria</summary>
    Private Sub FillImportLibraryTable()
        ' Step numbers 1–3 are the keys ImportLibrary passes to UpdateStepStatus, in the order
        ' passwords, estuder, ebook. Renumbering one side without the other leaves a status
        ' unrecorded. The constructor calls this once; a second call would append duplicate
        ' rows, and only the first match for each step gets updated.
        Try

            If Me.ImportLibraryProgressTable Is Nothing Then
                Me.ImportLibraryProgressTable = New StepProgressTableDataTable
            End If

            Dim CurrentStepProgressTableRow As StepProgressTableRow
            CurrentStepProgressTableRow = Me.ImportLibraryProgressTable.NewStepProgressTableRow
            CurrentStepProgressTableRow._Step = 1
            CurrentStepProgressTableRow.StepDescription = "Creación de la base de datos de passwords."
            Me.ImportLibraryProgressTable.Rows.Add(CurrentStepProgressTableRow)

            CurrentStepProgressTableRow = Me.ImportLibraryProgressTable.NewStepProgressTableRow
            CurrentStepProgressTableRow._Step = 2
            CurrentStepProgressTableRow.StepDescription = "Creación de la base de datos de estuder."
            Me.ImportLibraryProgressTable.Rows.Add(CurrentStepProgressTableRow)

            CurrentStepProgressTableRow = Me.ImportLibraryProgressTable.NewStepProgressTableRow
            CurrentStepProgressTableRow._Step = 3
            CurrentStepProgressTableRow.StepDescription = "Creación de la base de datos de ebook."
            Me.ImportLibraryProgressTable.Rows.Add(CurrentStepProgressTableRow)
        Catch ex As Exception
            Dim nError As String = String.Format("CLS_Project.FillImportLibraryTable: {0}", ex.Message)
            Console.WriteLine(nError)
            Throw New Exception(nError)
        End Try
    End Sub

    ''' <summary>
    ''' Each database is attempted independently. A failure is written to that step's row and
    ''' the next database is still tried, so the function returns True even when all three fail.
    ''' If ConfigurationIsValid returns False, nothing is created and the function ends without
    ''' Return, yielding the Boolean default False.
    ''' </summary>
    Public Function ImportLibrary(ByVal nProject As CLS_ProjectInfo, ByVal WindowsAuth As Boolean) As Boolean
        Dim ProjectObject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

        'Primero validamos si la configuracion es correcta
        If ProjectObject.ConfigurationIsValid(nProject, WindowsAuth) Then
            Try
                'Creamos la base de datos de passwords
                ProjectObject.CreatePassDatabase(nProject)
                UpdateStepStatus(1, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(1, ex.Message, False)
            End Try

            Try
                'Creamos la base de datos de estuder
                ProjectObject.CreateEstuderDatabase(nProject)
                UpdateStepStatus(2, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(2, ex.Message, False)
            End Try

            Try
                'Creamos la base de datos de ebook
                ProjectObject.CreateEbookDatabase(nProject)
                UpdateStepStatus(3, "Listo", True)
            Catch ex As Exception
                UpdateStepStatus(3, ex.Message, False)
            End Try

            Return True
        End If

    End Function

    ''' <summary>
    ''' Records the message and result on the first row whose Step equals the given number. If
    ''' no row matches, nothing changes. It always returns True.
    ''' </summary>
    Private Function UpdateStepStatus(ByVal [Step] As Integer, ByVal Message As String, ByVal Result As Boolean) As Boolean
        Dim StepProgressTableRows() As StepProgressTableRow
        StepProgressTableRows = CType(Me.ImportLibraryProgressTable.Select(String.Format("Step = {0}", [Step]), "", DataViewRowState.CurrentRows), StepProgressTableRow())

        If Not StepProgressTableRows Is Nothing AndAlso StepProgressTableRows.Length > 0 Then
            Dim _StepProgressTableRow As StepProgressTableRow = StepProgressTableRows(0)
            _StepProgressTableRow.StepMessage = Message
            _StepProgressTableRow.StepResult = Result
        End If
        Application.DoEvents()
        Return True
    End Function

    ''' <summary>Crea un proyecto nuevo en base a la información de LicenseInfo y de ProjectInfo</summary>
    ''' <param name="LicenseInfo">objeto de tipo LicenseInfo con la información de la licencia necesaria para poder crear la licencia en la base de datos local de licenciamiento</param>
    ''' <param name="Project">objeto ProjectInfo con la configuración del proyecto nuevo que será creado.</param>
    ''' <returns>boleano que indica si la instalación del proyecto fue exitosa.</returns>
    Public Function CreateProject(ByVal LicenseInfo As CLS_LicenseInfo, _
                                ByVal Project As CLS_ProjectInfo, _
                                ByVal CreatePassDatabase As Boolean, _
                                ByVal CreateEstuderDatabase As Boolean, _
                                ByVal CreateEbookDatabase As Boolean, _
                                ByVal LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy, _
                                ByVal WindowsAuth As Boolean) As Boolean
        ' Any failure stops the creation at that step and is rethrown, so databases created in
        ' earlier steps stay as they are. Each Create flag chooses between creating that
        ' database and only checking its schema.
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

            'Ahora verificamos si la configuración es válida
            Dim ProjectObject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If Not ProjectObject.ConfigurationIsValid(Project, WindowsAuth) Then
                Throw New Exception("La configuración del proyeto no es válida.")
            End If
            ProgressRow.Value += 1


            'Ahora creamos el proyecto en la base de datos de passwords
            If CreatePassDatabase Then
                ProgressRow.Message = "Paso 3: Creamos la base de datos de passwords..."
                Application.DoEvents()

                'Creamos la base de datos de passwords
                If Not ProjectObject.CreatePassDatabase(Project) Then
                    ' A False result from a create call becomes an exception so the whole
                    ' creation stops; the estuder and ebook databases below follow the same
                    ' rule.
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If

            Else
                ProgressRow.Message = "Paso 3: verificamos la base de datos de passwords..."
                Application.DoEvents()

                ProjectObject.VerifyPasswordsDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1


            If CreateEstuderDatabase Then
                'Ahora creamos el proyecto en la base de datos del estuder
                ProgressRow.Message = "Paso 4: Creamos la base de datos de estuder..."
                Application.DoEvents()

                If Not ProjectObject.CreateEstuderDatabase(Project) Then
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If

            Else
                'Ahora verificamos el proyecto en la base de datos del estuder
                ProgressRow.Message = "Paso 4: Verificamos la base de datos de estuder..."
                Application.DoEvents()

                ProjectObject.VerifyEstuderDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1


            If CreateEbookDatabase Then
                'Ahora creamos el proyecto en la base de datos de documentos
                ProgressRow.Message = "Paso 5: Creamos la base de datos de ebook..."
                Application.DoEvents()

                If Not ProjectObject.CreateEbookDatabase(Project) Then
                    Throw New Exception("No fue posible conectar con las bases de datos de este proyecto.")
                End If

            Else
                'Ahora verificamos la base de datos del ebook
                ProgressRow.Message = "Paso 5: Verificamos la base de datos de ebook..."
                Application.DoEvents()

                ProjectObject.VerifyEbookDatabaseSchema(Project)
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 6: Guardamos la configuración del LORVAVEX.Sys..."
            Application.DoEvents()

            'Guardamos la configuración en el archivo lorvavex.sys
            PROCNASA.GLOBAL.CONFIG = ProjectObject.GetConnectionStringsObject(Project)
            ' Steps 7–11 take their connection strings from PROCNASA.GLOBAL.CONFIG, so it must
            ' be rebuilt from Project and saved before them. ProjectCode is not set yet at
            ' this point; it is written and saved again once the license server returns the
            ' id.
            PROCNASA.GLOBAL.CONFIG.LoadXMLSchema()
            PROCNASA.GLOBAL.CONFIG.Save()
            PROCNASA.GLOBAL.CONFIG.Read()
            ProgressRow.Value += 1


            Application.DoEvents()


            ProgressRow.Message = "Paso 7: Ejecutamos los scripts especificos de ebook..."
            Application.DoEvents()

            'Ejecutamos los script generales y especificos de la base de datos del ebook
            ProjectObject.EbookDatabaseVerification(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ProgressRow.Value += 1


            'Ejecutamos los script generales y especificos de la base de datos del estuder
            ProgressRow.Message = "Paso 8: Ejecutamos los scripts especificos de estuder..."
            Application.DoEvents()

            ProjectObject.EstuderDatabaseVerification(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            ProgressRow.Value += 1


            'Ejecutamos los script generales y especificos de la base de datos de passwords
            ProgressRow.Message = "Paso 9: Ejecutamos los scripts especificos de passwords..."
            Application.DoEvents()

            ProjectObject.PassDatabaseVerification(PROCNASA.GLOBAL.CONFIG.PassConnectionString)
            ProgressRow.Value += 1

            ' The internal book verification needs a loaded user. The LORVAVEX login is tried
            ' first, then the first user found, and without either the creation stops.
            ProgressRow.Message = "Paso 10: Verificamos la estructura de los books internos...                "
            Application.DoEvents()

            'Primero obtenemos el usuario llamado LORVAVEX
            PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")

            'En esos casos tomaremos el primer usuario que encontremos
            If PROCNASA.GLOBAL.gUsuario Is Nothing Then
                PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetFirstUser()
            End If

            If PROCNASA.GLOBAL.gUsuario Is Nothing Then
                Throw New Exception("No existe un usuario para poder hacer las operaciones.")
            End If

            'Ahora verificamos la structura de los books internos
            Dim BookVerificacion As New CoreFoundation.eBook.BusinessLayer.CLS_InternalBook_StructVerification
            BookVerificacion.ProgressTable = m_ProgressTable
            BookVerificacion.ExecuteBookVerification()
            ProgressRow.Value += 1

            'Ejecutamos los script finales del chavo
            ProgressRow.Message = "Paso 11: Ejecutamos el script final de ebook..."
            Application.DoEvents()

            'Ejecutamos la parte final del chavo
            ProjectObject.FinaleBookVerificationStruct(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ProgressRow.Value += 1


            'Ahora verificamos si los permisivos del ciclo de firmas son correctos, esto se hace en el cliente ya que se puede configurar a que Area pertene
            ProgressRow.Message = "Paso 12: Verificamos los permisivos del ciclo de firmas..."

            Dim CicloFirmasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_CicloDeFirmasBAL
            CicloFirmasBAL.VerificaPermisivoCicloFirmas()
            ProgressRow.Value += 1


            'Ahora validamos al usuario de integrador
            'este proceso se debe de ejecutar en el servidor que no este utilizando el integrador.
            'recomendamos que se utilice en el servidor de aplicaciones
            ProgressRow.Message = "Paso 13: Verificamos los permisivos del integrador..."
            Dim IntegratorConfigBAL As New CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_IntegratorConfig_BAL
            IntegratorConfigBAL.VerifyIntegratorPermits()
            ProgressRow.Value += 1


            ' The license server assigns the project id, which replaces Project.Id. The next
            ' two steps depend on it: one writes it as ProjectCode and the other passes
            ' Project to SaveLicenseToLocalServer. Both must stay after this call.
            ProgressRow.Message = "Paso 14: Se crea la informacion de proyecto en servidor de licencias..."
            Application.DoEvents()

            'Creamos el proyecto en el servidor de licencias
            Project.Id = LicenseServiceProxy.CreateProject(Project)
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 15: Volvemos a guardar el LorvavexSys con el id del proyecto..."
            Application.DoEvents()

            'Volvemos a guardar el archivo lorvavex.sys esta vez con el ID del proyecto de licencia
            PROCNASA.GLOBAL.CONFIG.ProjectCode = CStr(Project.Id)
            PROCNASA.GLOBAL.CONFIG.Save()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 16: Replicamos la información de licenciamiento de manera local..."
            Application.DoEvents()

            'Esta es la información de las relaciones entre el proyecto de licencia y el proyecto local
            ProjectObject.SaveLicenseToLocalServer(Project, LicenseInfo)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 17: Guardamos la información del producto..."
            Application.DoEvents()

            Dim VersionBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            Dim VersionObject As CLS_ProductInfo = VersionBAL.GetEntityObject


            ' When GetEntityObject returns Nothing a new object is created, so the version is
            ' saved either way.
            If VersionObject Is Nothing Then
                VersionObject = New CLS_ProductInfo
            End If
            VersionObject.EstuderVersion = "5.2.2.5"
            VersionBAL.Save(VersionObject)
            ProgressRow.Value += 1

            Return True
        Catch ex As Exception
            ' Callers receive a plain Exception whose message carries the method name, such as
            ' "CLS_Project.CreateProject: " followed by the original message. The same text is
            ' written to the console.
            Dim nError As String = String.Format("CLS_Project.CreateProject: {0}", ex.Message)
            Console.WriteLine(nError)
            Throw New Exception(nError)
        End Try

    End Function


    ''' <summary>Esta funcion nos permite copiar el proyecto de una base de datos a otro, para ello es necesario proporcionar el proyecto original, el proyecto destino y el acceso a las bases de datos.</summary>
    ''' <param name="SourceProjectInfo">proyecto original que sera replicado</param>
    ''' <param name="TargetProjectInfo">proyecto de destino que recibera el proyecto original</param>
    ''' <returns>identificador del nuevo proyecto.</returns>
    Public Function CopyProject(ByVal LicenseInfo As CLS_LicenseInfo, ByVal SourceProjectInfo As CLS_ProjectInfo, ByVal TargetProjectInfo As CLS_ProjectInfo, ByVal LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy, ByVal WindowsAuth As Boolean) As Integer
        ' Copies the three databases from the source project's servers to the target's. It
        ' then points the global configuration at the target and runs the same scripts and
        ' verification as CreateProject. The result is the id returned by the license server.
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

            Dim ProjectObject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' Only the source connections are tested here; the target is checked through
            ' ConfigurationIsValid in the next step.
            If Not ProjectObject.VerifyConnectionToProjectDatabases(SourceProjectInfo) Then
                Throw New Exception("No es posible conectarse a las bases de datos que desea copiar.")
            End If
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 4: Validando la configuración del proyecto destino."
            Application.DoEvents()

            'Ahora verificamos si la configuración del proyecto destino es válida
            If Not ProjectObject.ConfigurationIsValid(TargetProjectInfo, WindowsAuth) Then
                Throw New Exception("La configuración del proyeto destino no es válida.")
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 5: Copiando la base de datos de password..."
            Application.DoEvents()

            ' The databases are copied one at a time in the order passwords, estuder, ebook. A
            ' False result stops the copy, and any database already copied stays on the
            ' target.
            Dim SMOObject As New PROCNASA.DataAccess.CLS_SMO
            If Not SMOObject.CopyDatabase(New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(SourceProjectInfo.PasswordServer, SourceProjectInfo.PasswordUser, SourceProjectInfo.PasswordPassword, SourceProjectInfo.PasswordDatabase), _
                                       New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(TargetProjectInfo.PasswordServer, TargetProjectInfo.PasswordUser, TargetProjectInfo.PasswordPassword, TargetProjectInfo.PasswordDatabase)) Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de password no pudo ser copiada.")
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 6: Copiando la base de datos de estuder..."
            Application.DoEvents()

            If Not SMOObject.CopyDatabase(New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(SourceProjectInfo.EstuderServer, SourceProjectInfo.EstuderUser, SourceProjectInfo.EstuderPassword, SourceProjectInfo.EstuderDatabase), _
                                       New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(TargetProjectInfo.EstuderServer, TargetProjectInfo.EstuderUser, TargetProjectInfo.EstuderPassword, TargetProjectInfo.EstuderDatabase)) Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de estuder no pudo ser copiada.")
            End If
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 7: Copiando la bae de datos de ebook..."
            Application.DoEvents()

            If Not SMOObject.CopyDatabase(New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(SourceProjectInfo.EbookServer, SourceProjectInfo.EbookUser, SourceProjectInfo.EbookPassword, SourceProjectInfo.EbookDatabase), _
                                       New PROCNASA.DataAccess.EntityObjects.CLS_SQLConnectionInfo(TargetProjectInfo.EbookServer, TargetProjectInfo.EbookUser, TargetProjectInfo.EbookPassword, TargetProjectInfo.EbookDatabase)) Then
                Throw New Exception("Ocurrió un problema por lo cual la base de datos de ebook no pudo ser copiada.")
            End If
            ProgressRow.Value += 1


            ' From here on the global configuration points at the target, so every script and
            ' verification below runs against the copied databases.
            ProgressRow.Message = "Paso 8: Guardamos la configuración del LORVAVEX.Sys..."
            Application.DoEvents()

            'Guardamos la configuración en el archivo lorvavex.sys
            PROCNASA.GLOBAL.CONFIG = ProjectObject.GetConnectionStringsObject(TargetProjectInfo)
            PROCNASA.GLOBAL.CONFIG.LoadXMLSchema()
            PROCNASA.GLOBAL.CONFIG.Save()
            PROCNASA.GLOBAL.CONFIG.Read()
            ProgressRow.Value += 1


            Application.DoEvents()
            ProgressRow.Message = "Paso 9: Ejecutamos los scripts especificos de ebook..."
            Application.DoEvents()

            'Ejecutamos los script generales y especificos de la base de datos del ebook
            ProjectObject.EbookDatabaseVerification(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 10: Ejecutamos los scripts especificos de estuder..."
            Application.DoEvents()
            'Ejecutamos los script generales y especificos de la base de datos del estuder
            ProjectObject.EstuderDatabaseVerification(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            ProgressRow.Value += 1

            ProgressRow.Message = "Paso 11: Ejecutamos los scripts especificos de passwords..."
            Application.DoEvents()
            'Ejecutamos los script generales y especificos de la base de datos de passwords
            ProjectObject.PassDatabaseVerification(PROCNASA.GLOBAL.CONFIG.PassConnectionString)
            ProgressRow.Value += 1

            ' Unlike CreateProject, the user comes only from the LORVAVEX login, with no
            ' fallback to the first user.
            ProgressRow.Message = "Paso 12: Verificamos la estructura de los books internos...                "
            Application.DoEvents()

            'Primero obtenemos el usuario llamado LORVAVEX
            PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")

            'Ahora verificamos la structura de los books internos
            Dim BookVerificacion As New CoreFoundation.eBook.BusinessLayer.CLS_InternalBook_StructVerification
            BookVerificacion.ProgressTable = m_ProgressTable
            BookVerificacion.ExecuteBookVerification()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 13: Ejecutamos los scripts finales de ebook..."
            Application.DoEvents()
            'Ejecutamos la parte final del chavo
            ProjectObject.FinaleBookVerificationStruct(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 14: Guardamos la version del programa en la base de datos local..."
            Application.DoEvents()

            Dim VersionBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            VersionBAL.Save()
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 15: Se crea la informacion de proyecto en servidor de licencias..."
            Application.DoEvents()
            'Creamos el proyecto en el servidor de licencias
            Dim ProjectCode As Integer = LicenseServiceProxy.CreateProject(TargetProjectInfo)
            ProgressRow.Value += 1


            ProgressRow.Message = "Paso 16: Replicamos la información de licenciamiento de manera local..."
            Application.DoEvents()
            'Esta es la información de las relaciones entre el proyecto de licencia y el proyecto local
            ProjectObject.SaveLicenseToLocalServer(TargetProjectInfo, LicenseInfo)
            ProgressRow.Value += 1

            Return ProjectCode
        Catch ex As Exception
            ' Callers receive a plain Exception whose message is prefixed with
            ' "CLS_Project.CopyProject: ", and the same text is written to the console.
            Dim nError As String = String.Format("CLS_Project.CopyProject: {0}", ex.Message)
            Console.WriteLine(nError)
            Throw New Exception(nError)
        End Try
    End Function

#End Region

#Region "Funciones de progreso"
    ''' <summary>Este procedimiento le indica al progress bar que que debe de avanzar una étapa en la representacion del proceso de creación del proyecto</summary>
    Private Sub PerformStep()
        ' Each finished block adds 10 to the bar value and one to the resume point. When a
        ' pipe is attached the new value is also sent; after three blocks from 0, for example,
        ' the reader receives "[PROGRESS]30".
        ProgressRow.Value += 10
        [Step] += 1
        Application.DoEvents()

        If Not Me.namedPipeClientStream Is Nothing Then
            SendMessagePipe("[PROGRESS]" & ProgressRow.Value.ToString)
        End If
    End Sub

    ''' <summary>Le indica al progress bar que debe de presentar un mensaje de proceso en proceso de creación</summary>
    ''' <param name="Message">mensaje con una explicacion de la étapa que se esta ejecutando en el proceso de creacion del proyecto</param>
    Private Sub SendStepMessage(ByVal Message As String)
        ' Only the message changes here; the bar value moves in PerformStep. DoEvents lets a
        ' bound form repaint the new text before the step's work starts.
        ProgressRow.Message = Message
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The text is written as ASCII bytes, so any non-ASCII character arrives as '?'. This is
    ''' only called when namedPipeClientStream is set.
    ''' </summary>
    Private Sub SendMessagePipe(ByVal Message As String)
        Dim data() As Byte
        data = System.Text.Encoding.ASCII.GetBytes(Message)
        Me.namedPipeClientStream.Write(data, 0, data.Length)
    End Sub
#End Region

End Class
