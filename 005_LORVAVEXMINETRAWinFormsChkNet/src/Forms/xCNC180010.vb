' Windows Forms screen that lists the projects tied to one license and lets the user select,
' inspect, create, copy, back up, restore, delete or extend them. The caller sets LicenseInfo,
' LicenseServiceProxy, AdminMode and UserLogin before the form loads. The Load handler then builds
' the business objects, enables the admin-only buttons and fills the grid through LoadProjects.
' Each ribbon handler follows the same pattern: it clears the shared bEnableEvents flag, shows a
' wait cursor, works on the focused grid row, and restores the flag, cursor and status text in
' Finally. Selecting or backing up a project writes the shared CONFIG object, which the Plugins
' handler can later reuse.
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Imports LORVAVEX.PROCNASA.GLOBAL


Namespace Forms
''' <summary>
''' Form that keeps no project list of its own: each LoadProjects call replaces the grid's data
''' source, so the focused row is the only per-project state the handlers read.
''' </summary>
Public Class xCNC180010

    ''' <summary>
    ''' Variable que almacena la informacion de la version.
    ''' </summary>
    ''' <remarks></remarks>
    Private EstuderVersion As String = ""


    ''' <summary>
    ''' Objetos de la BAL que se utilizaran para manejar la logica de negocio.
    ''' </summary>
    ''' <remarks></remarks>
    Private ProjectBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
    ''' <summary>
    ''' Instancia que me permite obtener la informacion de cada proyecto con su licencia.
    ''' </summary>
    ''' <remarks></remarks>
    Private LicenseBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_License


    ''' <summary>
    ''' Variable que almacena la informacion de la licencia a la cual se le asociará el proyecto.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    ''' <summary>
    ''' Must be set before the form loads, because Load skips LoadProjects when it is Nothing. The
    ''' create, copy and restore paths, and LoadProjects itself, read SerialKey from it directly.
    ''' </summary>
    Public Property LicenseInfo() As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(ByVal Value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
            m_LicenseInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Read during Load by VerifyPermitions and by the wizard check, so changing it after the form
    ''' has loaded does not re-enable or disable any button.
    ''' </summary>
    Private m_AdminMode As Boolean
    ''' <summary>
    ''' Variable que indica si esta administrador mostrará todos los proyectos disponibes en esa licencia.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property AdminMode() As Boolean
        Get
            Return m_AdminMode
        End Get
        Set(ByVal Value As Boolean)
            m_AdminMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by the select handler to build a per-user file name. A Nothing or empty value
    ''' skips the file deletion there.
    ''' </summary>
    Private m_UserLogin As String
    Public Property UserLogin() As String
        Get
            Return m_UserLogin
        End Get
        Set(ByVal Value As String)
            m_UserLogin = Value
        End Set
    End Property

    ''' <summary>
    ''' Gateway to the license service. LoadProjects fetches the list through it, the create and
    ''' copy handlers ask it whether another project is allowed, delete goes through it, and it is
    ''' handed on to each child form.
    ''' </summary>
    Private m_LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return m_LicenseServiceProxy
        End Get
        Set(ByVal Value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = Value
        End Set
    End Property

#Region "Carga y Muestra del formulario."



    Private Sub xCNC180010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart makes this body run only the first time Load fires, and bEnableEvents keeps it
        ' from running while another handler has cleared the flag.
        If bStart = True Then
            bStart = False

            If bEnableEvents = True Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                ' The status bar shows the form's Name and an empty user caption.
                FormNameBarStaticItem.Caption = Me.Name
                UserNameBarStaticItem.Caption = ""

                ' The form is shown before the slow steps so the status messages and wait cursor
                ' are visible while projects are fetched.
                Try


                    'Muestra el formulario
                    Me.Show()

                    SetProgramMessage("Se verifican los permisivos...")
                    VerifyPermitions()

                    SetProgramMessage("Obteniendo la version del producto...")
                    ' The fixed string placed in this caption is what the select handler later
                    ' compares against the project's stored version and stamps onto the project.
                    VersionBarStaticItem.Caption = Me.GetEstuderVersion()

                    ' Both business objects are created only here, so the handlers that call
                    ' ProjectBAL depend on Load having reached this point.
                    Me.LicenseBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_License
                    Me.ProjectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                    'Carga la informacion de proyectos.
                    If Me.LicenseInfo IsNot Nothing Then
                        ' LoadProjects needs LicenseInfo.SerialKey, which is why it runs only
                        ' inside this non-Nothing branch.
                        Me.LoadProjects()
                    Else
                        MessageBox.Show("No ha especificado la licencia para obtener los proyectos.")
                    End If

                    'Validaciones para sugerir la creacion de proyectos.
                    If AdminMode = True Then
                        ' Runs after LoadProjects so the grid's row count reflects the fetched
                        ' list; an empty grid leads to the wizard offer.
                        Me.SuggestCreateProjectWizard()
                    End If

                Catch ex As Exception
                    ' An exception in any load step lands here, and the steps after it are
                    ' skipped.
                    MessageBox.Show(String.Format("xCNC180010_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#End Region

#Region "DevExpress Events"

    ''' <summary>
    ''' Makes the focused project the active one: checks its three databases, optionally upgrades
    ''' them, copies license data locally, writes the settings file, removes the per-user file and
    ''' refreshes the grid.
    ''' </summary>
    Private Sub SelectProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SelectProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' GetFocusedRow returns Nothing when no row is focused, which turns the whole
                ' handler into a no-op.
                Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectsGridView.GetFocusedRow()
                If Project IsNot Nothing Then
                    ' CONFIG is assigned before the connection check, so it already holds this
                    ' project's connection strings even when the check below fails.
                    CONFIG = ProjectBAL.GetConnectionStringsObject(Project)
                    Me.SetProgramMessage("Validando conexión con la base de datos...")
                    ' And, not AndAlso, is used, so all three connection strings are tried even
                    ' after one fails. Any failure raises the exception that the Catch block turns
                    ' into a user message.
                    If Not (Procnasa.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.PassConnectionString) And Procnasa.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.EstuderConnectionString) And Procnasa.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString)) Then
                        Throw New Exception("No se pudo seleccionar este proyecto debido a que no se pudo establecer conexión con la base de datos.")
                    Else
                        Me.SetProgramMessage("Obteniendo la informacion de la version...")
                        ' The product info is read from the project's own Estuder database, giving
                        ' the version recorded there.
                        Dim oProductInfoBAL = New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo With {.ConnectionString = CONFIG.EstuderConnectionString}
                        Dim oProductInfo = oProductInfoBAL.GetEntityObject
                        'Si la version se encuentra mas actualizada que el proyecto, se realiza la actualziacion o se forza a hacerlo
                        If oProductInfo.EstuderVersion < Me.VersionBarStaticItem.Caption OrElse System.Windows.Forms.MessageBox.Show(String.Format("¿Desea ejecutar el proceso de actualización de la base de datos del proyecto?.", Me.ProductVersion, oProductInfo.EstuderVersion, vbNewLine), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Me.SetProgramMessage("Actualizando el proyecto...")
                            ' A separate business object from the MINETRA namespace does the
                            ' verification; its ProgressTable is what the progress form is built
                            ' on.
                            Dim oProjectBal As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                            ' Stamping the target version on the project before verification means
                            ' VerifyProjectDatabases and the later SaveLicenseToLocalServer call
                            ' both receive it.
                            Project.Exe_Version = VersionBarStaticItem.Caption
                            ' The Using block disposes the progress form once the verification
                            ' loop ends. Its bar is given a range of 0 to 100.
                            Using oFrm As New xFrmProgress(oProjectBal.ProgressTable)
                                oFrm.ProgressBarControl1.Properties.Maximum = 100
                                oFrm.Show(Me)
                                ' DoEvents lets the progress form paint before the blocking
                                ' verification call starts.
                                Application.DoEvents()
                                Dim done As Boolean
                                Dim strError As String = ""
                                ' Each pass calls VerifyProjectDatabases with the same project. An
                                ' exception leaves done False and keeps its message in strError.
                                ' The loop repeats only while done is False and the user answers
                                ' Yes. A False result without an exception repeats with the
                                ' previous or empty error text.
                                Do
                                    Try
                                        done = oProjectBal.VerifyProjectDatabases(Project)
                                    Catch ex As Exception
                                        strError = ex.Message
                                    End Try
                                Loop While Not done AndAlso System.Windows.Forms.MessageBox.Show(String.Format("El proceso de verificación no se completó, ¿Desea volver a intentar desde el paso en el que se interrumpió?{0}{0}El Error: {1}", vbNewLine, strError), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                                ' The progress form is closed explicitly before the Using block
                                ' disposes it.
                                oFrm.Close()

                            End Using
                        End If


                        Me.SetProgramMessage("Replicando la informacion de licenciamiento a la base de datos local...")
                        ' Runs whether or not the upgrade was accepted, so license data is
                        ' replicated on every successful selection.
                        ProjectBAL.SaveLicenseToLocalServer(Project, Me.LicenseInfo)



                        Me.SetProgramMessage("Guardando la configuracio en archivo .Sys...")



                        ' The schema is loaded, the settings saved and then read back, so CONFIG
                        ' reflects what was written to the settings file.
                        CONFIG.LoadXMLSchema()
                        CONFIG.Save()
                        CONFIG.Read()

                        ' The per-user .sys file is deleted only when a login is set and it is not
                        ' LORVAVEX (case-insensitive). The file name is relative to the current
                        ' working directory.
                        If Not String.IsNullOrEmpty(m_UserLogin) AndAlso String.Compare(UserLogin.Trim(), "LORVAVEX", True) <> 0 AndAlso System.IO.File.Exists(String.Format("{0}.sys", UserLogin)) Then
                            System.IO.File.Delete(String.Format("{0}.sys", UserLogin))
                        End If

                        'Obtiene el nuevo proyecto para mostrar los cambios que podria haber sufrido.
                        Dim oldFocusedRow As Integer = ProjectsGridView.GetRowHandle(ProjectsGridView.GetFocusedDataSourceRowIndex())

                        ' The focused position is captured before the reload. MoveBy is a relative
                        ' move, so the saved handle serves as an offset from wherever the reloaded
                        ' grid places focus.
                        Me.LoadProjects()

                        ProjectsGridView.MoveBy(oldFocusedRow)

                        MessageBox.Show("Configuracion del proyecto seleccionado correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ' The message text is matched by substring: Cannot open database, error: 40 and
                ' Login failed each map to a fixed Spanish explanation, and any other text is
                ' shown as is.
                Dim strError As String
                If ex.Message.Contains("Cannot open database") Then
                    strError = String.Format("No se encontró el nombre de base de datos configurado")
                ElseIf ex.Message.Contains("error: 40") Then
                    strError = String.Format("No se pudo establecer conexión con el Servidor de Base de Datos.{0}", System.Environment.NewLine) +
                               String.Format("Favor de revisar que tenga acceso al Servidor y el servicio de SQL se encuentre activo.{0}", System.Environment.NewLine) +
                               String.Format("Si persiste el problema, contacte a Soporte para su atención inmediata.{0}", System.Environment.NewLine)
                ElseIf ex.Message.Contains("Login failed") Then
                    strError = String.Format("El nombre de usuario y/o contraseña de base de datos son incorrectos")
                Else
                    strError = ex.Message
                End If
                MessageBox.Show(String.Format(strError), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Runs on success, failure or early exit, so the guard flag and cursor are always
                ' restored.
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection settings form for the focused project in read-only mode, with the same
    ''' proxy. Nothing is reloaded afterwards, since no change is expected.
    ''' </summary>
    Private Sub ConsultProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConsultProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectsGridView.GetFocusedRow()
                If Project IsNot Nothing Then
                    Using frmConnSettings As New xCNC190010
                        frmConnSettings.ProjectInfo = Project
                        frmConnSettings.ReadOnly = True
                        frmConnSettings.LicenseServiceProxy = Me.LicenseServiceProxy
                        frmConnSettings.ShowDialog(Me)
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ConsultProjectBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CreateProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CreateProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            ' The license service decides from the serial key whether another project may be
            ' created; when it says no, only a message is shown.
            Try
                'Validacion de licenciamiento
                If Me.LicenseServiceProxy.CanCreateNewProject(Me.LicenseInfo.SerialKey) Then
                    Dim frmCreateProject As New xCNC230010()
                    frmCreateProject.LicenseInfo = Me.LicenseInfo
                    frmCreateProject.LicenseServiceProxy = Me.LicenseServiceProxy
                    ' ShowDialog blocks until the creation form closes. The grid is then reloaded
                    ' and focus moved to the last row, whatever the dialog returned.
                    frmCreateProject.ShowDialog(Me)

                    Me.LoadProjects()
                    ProjectsGridView.MoveLast()
                Else
                    MessageBox.Show("Debido a su configuracion, ya no es posible crear mas proyectos en esta licencia.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("CreateProjectBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the focused project through the license service after confirmation, first trying to
    ''' back up its databases.
    ''' </summary>
    Private Sub DeleteProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectsGridView.GetFocusedRow()
                If Project IsNot Nothing Then
                    ' The prompt warns that the project's databases will be removed; only Yes goes
                    ' on.
                    If MessageBox.Show(String.Format("Confirma que desea eliminar el proyecto [{0}]. Considere que se intentarán eliminar las bases de datos del proyecto, por lo que LOS DATOS SE PERDERAN. {1}{1}¿Confirma que desea eliminar el proyecto?", Project.ConfigurationName, vbNewLine), "Importante", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        'Primero se respalda el proyecto.
                        Try
                            ' A backup is attempted first, but the empty Catch swallows any
                            ' failure, so deletion goes ahead either way.
                            Me.SetProgramMessage("Respaldando el proyecto...")
                            Me.ProjectBAL.BackupProject(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.EbookDatabase, Project.PasswordDatabase, Project.EstuderDatabase)
                        Catch
                        End Try
                        Me.SetProgramMessage("Eliminando el proyecto...")
                        ' Only a True result refreshes the grid and confirms. A False result ends
                        ' the handler with no message.
                        If Me.LicenseServiceProxy.DeleteProject(Project) Then
                            'Obtiene el nuevo proyecto para mostrar los cambios que podria haber sufrido.
                            Dim oldFocusedRow As Integer = ProjectsGridView.GetRowHandle(ProjectsGridView.GetFocusedDataSourceRowIndex())
                            ' The focus position is taken before the reload and then applied as a
                            ' relative move, as in the select handler.
                            Me.LoadProjects()
                            ProjectsGridView.MoveBy(oldFocusedRow)

                            MessageBox.Show("Proyecto eliminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("DeleteProjectBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Backs up the focused project after confirmation and a connectivity check.
    ''' </summary>
    Private Sub BackupProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BackupProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectsGridView.GetFocusedRow()
                If Project IsNot Nothing Then
                    If MessageBox.Show(String.Format("Confirma que desea ejecutar el proceso de respaldo para el proyecto [{0}]. Este proceso puede tardar algunos minutos.", Project.ConfigurationName, vbNewLine), "Importante", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Exit Sub inside this inner Try still runs the outer Finally, so the
                        ' flag, cursor and status text are restored.
                        Try
                            Me.SetProgramMessage("Verificando la conectividad con el proyecto.")
                            Me.ProjectBAL.VerifyConnectionToProjectDatabases(Project)
                        Catch ex As Exception
                            MessageBox.Show("No fue posible realizar la conexion a las bases de datos de este proyecto, por lo que por el momento no es posible respaldarlo")
                            Exit Sub
                        End Try

                        ' CONFIG is replaced with this project's connection strings and passed
                        ' whole to the BackupProject overload that takes it.
                        CONFIG = Me.ProjectBAL.GetConnectionStringsObject(Project)

                        ' BackupCanBeDone receives the individual server, credential and database
                        ' fields. When it returns False, nothing is backed up and no message
                        ' appears.
                        If Me.ProjectBAL.BackupCanBeDone(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.EbookDatabase, Project.PasswordDatabase, Project.EstuderDatabase) Then
                            Me.SetProgramMessage("Respaldando el proyecto...")
                            Me.ProjectBAL.BackupProject(CONFIG)
                            MessageBox.Show("Proyecto respaldado correctamente.", "Información.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the programs form for the focused project once its databases are reachable, its
    ''' version is recent enough and the settings file has been written.
    ''' </summary>
    Private Sub PluginsBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PluginsBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Dim oProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Me.ProjectsGridView.GetFocusedRow
                If oProject IsNot Nothing Then
                    'Verifica la conexión con la base de datos del proyecto.
                    Try
                        Me.SetProgramMessage("Verificando la conectividad con el proyecto.")
                        ' Same connectivity check as the backup handler; its Exit Sub also passes
                        ' through the outer Finally.
                        Me.ProjectBAL.VerifyConnectionToProjectDatabases(oProject)
                    Catch ex As Exception
                        MessageBox.Show(String.Format("No fue posible establecer la conexión a las bases de datos del proyecto [{0}], por lo que por el momento no es posible utilizar esta opción para este proyecto.", oProject.ConfigurationName))
                        Exit Sub
                    End Try

                    If New Version(oProject.Exe_Version) < New Version("5.1.0.0") AndAlso String.Compare("5.2.2.7", oProject.Exe_Version, True) > 0 Then
                        MessageBox.Show(String.Format("Para poder instalar o actualizar los programas predefinidos, primero debe actualizar la versión del proyecto a [{0}] haciendo click en el botón SELECCIONAR.", "5.2.2.7"), "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    'Create a Connection Strings Object to read/save the settings file.
                    If CONFIG Is Nothing OrElse String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                        ' CONFIG is rebuilt only when it is Nothing or lacks a system connection
                        ' string. Otherwise the object left by an earlier select or backup call is
                        ' reused as is, whichever project it came from.
                        CONFIG = Me.ProjectBAL.GetConnectionStringsObject(oProject)
                    End If
                    ' The settings are saved before the programs form opens, so that form works
                    ' from the current file contents.
                    CONFIG.LoadXMLSchema()
                    CONFIG.Save()

                    ' Shown modally but without an owner, unlike the other child dialogs here.
                    Using frmProgramas As New xCNC100014
                        frmProgramas.Project = oProject
                        frmProgramas.LicenseServiceProxy = Me.LicenseServiceProxy
                        frmProgramas.ShowDialog()
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("PluginsBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the focused project into a new one through the copy form, subject to confirmation and
    ''' the license's project limit.
    ''' </summary>
    Private Sub CopyProjectBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyProjectBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectsGridView.GetFocusedRow()
                If Project IsNot Nothing Then
                    ' The confirmation comes first; the license check below runs only after Yes.
                    If MessageBox.Show(String.Format("Importante: Esta opción solo está disponible si en este equipo tiene instalado el servicio de Integration Services de SQL Server. ¿Confirma que desea copiar el proyecto [{0}] a un nuevo proyecto?", Project.ConfigurationName), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        'Validacion de licenciamiento
                        If Me.LicenseServiceProxy.CanCreateNewProject(Me.LicenseInfo.SerialKey) Then
                            Using frmCopyProject = New xCNC210010
                                frmCopyProject.LicenseInfo = Me.LicenseInfo
                                frmCopyProject.SourceProjectInfo = Project
                                frmCopyProject.LicenseServiceProxy = Me.LicenseServiceProxy

                                ' Both preparation calls run before the dialog is shown, so it
                                ' opens with a default database and suggested names already filled
                                ' in.
                                frmCopyProject.GetNewProjectDefaultDatabase()
                                frmCopyProject.SuggestDatabaseNames()

                                ' The list is reloaded only when the copy dialog returns OK.
                                If frmCopyProject.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    'Obtiene el nuevo proyecto para mostrar los cambios que podria haber sufrido.
                                    Me.LoadProjects()

                                End If
                            End Using
                        Else
                            MessageBox.Show("Debido a su configuracion, ya no es posible crear mas proyectos en esta licencia.")
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("CopyProjectBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Needs no focused project: it opens the restore form with the license and proxy only.
    ''' </summary>
    Private Sub RestoreDatabaseBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestoreDatabaseBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                Using frmRestoreProject = New xCNC260010
                    frmRestoreProject.LicenseServiceProxy = Me.LicenseServiceProxy
                    frmRestoreProject.LicenseInfo = Me.LicenseInfo
                    frmRestoreProject.ShowDialog()
                End Using

                'Obtiene el nuevo proyecto para mostrar los cambios que podria haber sufrido.
                Me.LoadProjects()
                ' The list is reloaded and focus moved to the last row whatever the restore dialog
                ' returned.
                ProjectsGridView.MoveLast()


            Catch ex As Exception
                MessageBox.Show(String.Format("RestoreDatabaseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row reuses the select logic through PerformClick, so the same
    ''' bEnableEvents guard and button state apply.
    ''' </summary>
    Private Sub ProjectsGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectsGridView.DoubleClick
        Me.SelectProjectBarButtonItem.PerformClick()
    End Sub

#End Region

#Region "Core Operations"
    ''' <summary>
    ''' Obtiene la version de Estuder del sistema
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetEstuderVersion() As String
        Return "5.2.2.7"
    End Function

    ''' <summary>
    ''' Returns True once the grid has been bound and, where needed, the list serialized. Any
    ''' exception is shown and False is returned.
    ''' </summary>
    Private Function LoadProjects() As Boolean
        Dim Result As Boolean
        Try
            Me.SetProgramMessage("Obteniendo la informacion de los proyectos...")
            ' The list is fetched fresh from the license service on every call, keyed by the
            ' license serial.
            Dim Projects = Me.LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)

            ' A Nothing result is still bound, which clears the grid.
            Me.ProjetsGridControl.DataSource = Projects
            ' Columns are resized to the new content right after binding.
            Me.ProjectsGridView.BestFitColumns()
            Me.SetProgramMessage("Serializando los proyectos...")
            ' Serialization runs only for a non-empty list, so an empty fetch leaves any earlier
            ' serialized copy untouched.
            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                Me.ProjectBAL.SerializeProjects(Projects)
            End If

            Result = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Ties seven buttons to AdminMode. SelectProjectBarButtonItem is not touched here, so users
    ''' without admin mode can still select a project.
    ''' </summary>
    Private Function VerifyPermitions() As Boolean
        Me.ConsultProjectBarButtonItem.Enabled = Me.AdminMode
        Me.CreateProjectBarButtonItem.Enabled = Me.AdminMode
        Me.DeleteProjectBarButtonItem.Enabled = Me.AdminMode
        Me.BackupProjectBarButtonItem.Enabled = Me.AdminMode
        Me.PluginsBarButtonItem.Enabled = Me.AdminMode
        Me.CopyProjectBarButtonItem.Enabled = Me.AdminMode

        Me.RestoreDatabaseBarButtonItem.Enabled = Me.AdminMode
    End Function

    ''' <summary>
    ''' Procedimiento que se encarga de verificar las condiciones para sugerir al usuario la creación de un proyecto.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SuggestCreateProjectWizard()
        ' Offers the wizard only when the grid has no rows and the user answers Yes. The creation
        ' form opens modelessly with Show, so, unlike the create handler, no reload follows here.
        If ProjectsGridView.RowCount <= 0 AndAlso System.Windows.Forms.MessageBox.Show("Hemos detectado que aun no ha creado ningun proyecto de Minetra. Podemos ayudarle con un asistente de creación de proyectos o usted puede crear los proyectos dando click en el botón [Crear Proyecto]. ¿Desea que se le ayude a crear un nuevo proyecto con el asistente de creación de proyectos de Minetra?", "Pregunta", System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            'Redirije a los eventos de crear proyecto
            Dim frmCreateProject As New xCNC230010()
            frmCreateProject.LicenseInfo = Me.LicenseInfo
            frmCreateProject.LicenseServiceProxy = Me.LicenseServiceProxy
            frmCreateProject.Show(Me)
        End If
    End Sub
#End Region


End Class
End Namespace
