' Migrates the projects licensed to the current serial key into the central DbMinetra database and
' shows each project's status in a grid. Three background callbacks drive it: one loads the
' project list, one downloads each ticked project's groups, relations, puestos, users and
' satellite products into shared in-memory DataTables, and one writes those tables to DbMinetra.
' The download must finish before the import starts, because the import reads only what the
' download queued. Within each project, users are saved after groups and puestos, since a user's
' group and puesto ids come from the NewId values those saves write. Worker methods report through
' FireEvent with a StepCustom string and, for progress, a ProcessStatus object; the matching
' CallBack_* handler updates splashes, buttons and grid cells.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Funciones

Namespace Controls
 
 ''' <summary>
 ''' Flow: LoadProjects fills the grid. The Importar button downloads each selected project's data
 ''' on a background thread (GetDataProjects). On FINISHED, a second thread imports the queued data
 ''' into DbMinetra (ImportDataToDbMinetra). Both report through CLS_BackgroundCallBack events
 ''' keyed by StepCustom strings.
 ''' </summary>
 Public Class MigrateProjectsXtraUserControl

  ''' <summary>
  ''' The Load handler pairs each callback with one CallBack_* method. A worker thread started
  ''' through RunMethod raises FireEvent on it, and that method switches on StepCustom.
  ''' GetDataProjects and ImportDataToDbMinetra also reach CallBackGetData and CallBackImport
  ''' through SetProgressStatusDownload and SetProgressStatusImport, not only through their
  ''' parameter.
  ''' </summary>
  Private CallBackProjects As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
  Private CallBackGetData As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
  Private CallBackImport As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack

  ''' <summary>
  ''' SplashDownload and SplashImport are progress-bar splashes fed by PROGRESS_DOWNLOAD and
  ''' PROGRESS_IMPORT. splashLoading is the plain splash shown while LoadProjects fetches the
  ''' project list.
  ''' </summary>
  Private SplashDownload As LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash
  Private SplashImport As LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash
  Private splashLoading As LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash

#Region "Data Tables"
  ''' <summary>
  ''' The Load handler fills it with the tables that EstructureTableProducts and
  ''' EstructureTableProjects have just built. ListToDatatable later appends to that same
  ''' dtAllProjects instance rather than creating a new one.
  ''' </summary>
  Private dbMinetra As New DataSet("DbMinetra")
#End Region

  ''' <summary>
  ''' The Load handler replaces this with the table from EstructureTableProducts. TableProducts adds
  ''' one row per matched satellite of each downloaded project. The import stage selects those rows
  ''' by PROJECTID and writes Imported and ID back.
  ''' </summary>
  Private dtProducts As New DataTable("Products")
  'Table con todos los productos del software
  Private AllProducts As List(Of CLS_ProductoSatelliteInfo)


  ''' <summary>
  ''' Stored in ProcessStatus.TypeProcess: GetDataProjects uses Download and ImportDataToDbMinetra
  ''' uses Import. The progress handlers tell the two apart by which callback raised the event, not
  ''' by this value.
  ''' </summary>
  Enum TypeProcess
   Download = 1
   Import = 2
  End Enum

  ''' <summary>
  ''' Holds the current stage in ProcessStatus.StepProcess. The progress handlers branch only on
  ''' Projects, which updates the ImportGridColumn cell, and Products, which updates the
  ''' DataGridColumn cell. Puess, Groups and Users events only move the splash bar. The download
  ''' stage sends only Projects and Products.
  ''' </summary>
  Enum StepProcess
   Projects
   Puess
   Groups
   Users
   Products
  End Enum

  ''' <summary>
  ''' ListProjects comes from the license service for LicenseInfo.SerialKey and becomes the grid
  ''' rows. ProjectsImported is what ProjectBAL.DeserializeProjects returns, and YaImportados uses
  ''' it to lock the rows of projects migrated earlier.
  ''' </summary>
  Private ListProjects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
  Private ProjectsImported As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
  Private ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

#Region "Data Tables Project"
  ''' <summary>
  ''' Queue of projects for the import stage. Each run's first download creates it as a Clone of
  ''' dtAllProjects, so it keeps the PROJECTID primary key. It gets one row per ticked project whose
  ''' password server answered, shared ones included. The download FINISHED handler starts the
  ''' import only when this table has rows.
  ''' </summary>
  Private dtProjectsToImport As DataTable
  Private dtAllProjects As New DataTable("Projects")
#End Region

#Region "Data Tables User"
  'Tabla de usuarios a importar
  Private dtUsuariosToImport As New DataTable()
  'Tabla de datos que se usara para almacenar los conflictos de los usuarios y permitir que el usuario escoja como proceder
  Private dtConflictosUsuarios As New DataTable()
  ''' <summary>
  ''' Central users loaded at the start of each download. ObtenerUsuarios compares incoming INICPW
  ''' values against this table before it looks at the queued users.
  ''' </summary>
  Private dtUsuariosImported As DataTable
#End Region

#Region "Data Tables Groups"
  ''' <summary>
  ''' Each incoming group ends in exactly one outcome: a new row in dtGruposToImport, the existing
  ''' rows plus the incoming row in dtConflictosGrupos, or nothing at all for a match on the default
  ''' group. dtGruposImported holds the central groups read from DbMinetra.
  ''' </summary>
  Private dtGruposToImport As New DataTable()
  Private dtConflictosGrupos As New DataTable()
  Private dtGruposImported As New DataTable()
#End Region

#Region "Data Tables Puestos"
  ''' <summary>
  ''' Puestos follow the same three-way split as groups, keyed on CVEPUESS instead of name and
  ''' description.
  ''' </summary>
  Private dtPuestosToImport As New DataTable()
  Private dtConflictosPuestos As New DataTable()
  Private dtPuestosImported As New DataTable()
#End Region

#Region "DataTable Relations"
  'Tabla de datos que almacena las relaciones que se importaran
  Private dtRelationGroupsUsers As New DataTable
#End Region

  ''' <summary>
  ''' While a flag is True, the next matching Obtener* call rebuilds its to-import and conflict
  ''' tables as a Clone of the incoming table; for ConfigProject this happens in GetDataProjects.
  ''' Their schema therefore follows the first project seen in a run. ClearTables and ClearVariables
  ''' set all five flags back to True.
  ''' </summary>
  Private ConfigGroup As Boolean = True
  Private ConfigUser As Boolean = True
  Private ConfigPuesto As Boolean = True
  Private ConfigRelation As Boolean = True
  Private ConfigProject As Boolean = True

  ''' <summary>
  ''' Per-project context taken from the current dtAllProjects row in the download loop. The
  ''' Obtener* functions stamp rows with ProjectName and ProjectId. ImportDataToDbMinetra passes
  ''' License, as left by the last project the download loop reached, to its save calls.
  ''' </summary>
  Private ProjectName As String
  Private ProjectId As String
  Private License As String
  Private ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
  ''' <summary>
  ''' Divisor for both splash percentages. The button click sets it from the ticked rows,
  ''' GetDataProjects recounts it, and ImportDataToDbMinetra replaces it with the number of queued
  ''' projects.
  ''' </summary>
  Private TotalProjects As Integer

  Private ListProducts As New List(Of CLS_ProductoSatelliteInfo)

  ''' <summary>
  ''' The hosting form must set both properties before LoadProjects runs. The worker calls
  ''' GetProjects on the proxy with LicenseInfo.SerialKey, and a missing value surfaces as an ERROR
  ''' event. The import FINISHED handler also reads LicenseInfo.SerialKey.
  ''' </summary>
  Private m_LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
  Private m_LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
  Public Property LicenseServiceProxy() As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
   Get
    Return m_LicenseServiceProxy
   End Get
   Set(value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
    m_LicenseServiceProxy = value
   End Set
  End Property

  Public Property LicenseInfo() As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
   Get
    Return m_LicenseInfo
   End Get
   Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
    m_LicenseInfo = value
   End Set
  End Property


  ''' <summary>
  ''' Wires each callback to its handler and builds the splashes and table schemas. LoadProjects and
  ''' the import button both depend on this setup, so neither may run before this handler. Both
  ''' status grid columns get the editor from GetStatusRepositoryItemImageComboBox, and UpdateRow
  ''' writes StatusProcess values into those same columns.
  ''' </summary>
  Private Sub MigrateProjectsXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
   Try
    Me.CallBackProjects = New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    AddHandler Me.CallBackProjects.GralCallBack, AddressOf Me.CallBack_LoadProjects

    Me.CallBackGetData = New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    AddHandler Me.CallBackGetData.GralCallBack, AddressOf Me.CallBack_DownloadData

    Me.CallBackImport = New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
    AddHandler Me.CallBackImport.GralCallBack, AddressOf Me.CallBack_ImportData

    Me.SplashDownload = New Global.LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.ProgressBar)
    Me.splashLoading = New Global.LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash(Me)
    Me.SplashImport = New Global.LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.ProgressBar)

    EstructureTableProducts()
    EstructureTableProjects()

    dbMinetra.Tables.Add(dtAllProjects)
    dbMinetra.Tables.Add(dtProducts)

    Me.ImportGridColumn.ColumnEdit = GetStatusRepositoryItemImageComboBox(False)
    Me.DataGridColumn.ColumnEdit = GetStatusRepositoryItemImageComboBox(False)

   Catch ex As Exception
    MessageBox.Show(String.Format("MigrateProjectsXtraUserControl_Load: {0}", ex.Message))
   End Try
  End Sub

  Private Sub ImportSimpleButton_Click(sender As Object, e As EventArgs) Handles ImportSimpleButton.Click
   Try
    ' The interpolation produces the filter "Import = True". Rows whose Import is DBNull never
    ' match; YaImportados and UpdateRow use DBNull to lock migrated projects. A grid holding only
    ' locked or unticked rows therefore shows the no-selection message.
    Dim rows = dtAllProjects.Select($"Import = {True}")

    If rows.Length = 0 Then
     MessageBox.Show("No hay proyectos seleccionados", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
     Exit Sub
    End If

    If MessageBox.Show("Se importaran los Proyectos seleccionados" &
                      Environment.NewLine &
                      "Durante el proceso de importacion se podrian presentar problemas con registros duplicados " &
                      "durante el proceso se abrira un ventana para resolver los conflictos que se presenten" &
                      Environment.NewLine &
                      "¿Desea continuar?",
                      "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

     ' This value only seeds the splash text; GetDataProjects recounts the ticked rows on its own
     ' thread.
     Me.TotalProjects = rows.Length

     ' The worker receives CallBackGetData, so SHOWLOADING, PROGRESS_DOWNLOAD, FINISHED and ERROR
     ' from the download all reach CallBack_DownloadData.
     Me.CallBackGetData.RunMethod(New Threading.Thread(Sub()
                                                        Me.GetDataProjects(Me.CallBackGetData)
                                                       End Sub))
    End If

   Catch ex As Exception
    MessageBox.Show($"MigrarSimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try

  End Sub

  Private Sub ReloadSimpleButton_Click(sender As Object, e As EventArgs) Handles ReloadSimpleButton.Click
   Try
    Me.LoadProjects()

   Catch ex As Exception
    MessageBox.Show($"ReloadSimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Sub

  Private Sub ProjectsGridView_ShownEditor(sender As Object, e As EventArgs) Handles ProjectsGridView.ShownEditor
   Dim view = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
   ' Locks the check box of any row whose Import is DBNull: rows YaImportados marked as already
   ' migrated, and rows the import cleared. Rows holding True or False stay editable.
   view.ActiveEditor.Properties.ReadOnly = (Me.ProjectsGridView.GetRowCellValue(Me.ProjectsGridView.FocusedRowHandle, "Import") Is DBNull.Value)
  End Sub

  Private Sub SeleccionarTodosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SeleccionarTodosToolStripMenuItem.Click
   Me.CheckProjects(True)
  End Sub

  Private Sub DeseleccionarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeseleccionarToolStripMenuItem.Click
   Me.CheckProjects(False)
  End Sub

  ''' <summary>
  ''' Leaves DBNull rows as they are, so select-all and deselect-all never unlock a migrated
  ''' project.
  ''' </summary>
  Private Sub CheckProjects(Check As Boolean)
   If Me.dtAllProjects IsNot Nothing AndAlso Me.dtAllProjects.Rows.Count > 0 Then
    For Each row As DataRow In Me.dtAllProjects.Rows
     If (Not row.Item("Import") Is DBNull.Value) Then
      row.Item("Import") = Check
     End If
    Next
   End If
  End Sub

  ''' <summary>
  ''' Clears the grid table and every queue before starting the worker. A reload therefore always
  ''' rebuilds the list from the license service and drops anything an earlier download queued.
  ''' </summary>
  Public Sub LoadProjects()
   Try
    ClearVariables()
    Me.CallBackProjects.RunMethod(New System.Threading.Thread(
                              Sub()
                               LoadProjects(Me.CallBackProjects)
                              End Sub))

   Catch ex As Exception
    MessageBox.Show($"LoadProjects: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Sub

  ''' <summary>
  ''' Raises SHOWLOADING, then LOADDATA or EMPTY, then HIDELOADING and FINISHED. ListProjects and
  ''' ProjectsImported are assigned before LOADDATA is fired, because the handler reads them. On an
  ''' exception before FINISHED, the worker raises CANCELLED or ERROR instead and FINISHED is never
  ''' sent. The Finally block sends HIDELOADING again, so a successful run hides the splash twice.
  ''' </summary>
  Private Sub LoadProjects(CallBack As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
   Try

    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

    Me.ListProjects = Me.LicenseServiceProxy.GetProjects(Me.LicenseInfo.SerialKey)
    Me.ProjectsImported = Me.ProjectBAL.DeserializeProjects()

    If Me.ListProjects IsNot Nothing AndAlso Me.ListProjects.Count > 0 Then
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "LOADDATA"})
    Else
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "EMPTY"})
    End If

    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})

   Catch ex As Exception
    If CallBack.CancellationPending Then
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
    Else
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = String.Format("LoadProjects: {0}", ex.Message)})
    End If
   Finally
    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
   End Try
  End Sub

#Region "CallBacks"
  ''' <summary>
  ''' Runs the UI side of LoadProjects. After ERROR only Reload is re-enabled: SHOWLOADING disabled
  ''' both buttons and FINISHED never arrives. After EMPTY the import button is disabled, but
  ''' FINISHED follows and EnableButtons(True) turns it back on.
  ''' </summary>
  Private Sub CallBack_LoadProjects(sender As Object, e As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse)
   Try
    Select Case e.Response.StepCustom
     Case "ERROR"
      MessageBox.Show($"Error: {e.Response.StrValue}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Me.ReloadSimpleButton.Enabled = True
     Case "CANCELLED"
      MessageBox.Show("Se cancelo la carga de proyectos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
     Case "SHOWLOADING"
      Me.EnableButtons(False)
      Me.splashLoading.Show("Por favor espere", "Cargando proyectos...")
     Case "HIDELOADING"
      Me.splashLoading.Hide()
     Case "LOADDATA"
      ' ListToDatatable appends to the dtAllProjects that ClearVariables emptied and returns that
      ' same table. YaImportados must run before binding so migrated rows appear locked from the
      ' start. If ListToDatatable fails it returns Nothing, and the next line throws into this
      ' handler's catch.
      Me.dtAllProjects = Me.ListToDatatable(Me.ListProjects)
      Me.dtAllProjects.TableName = "Projects"
      Me.YaImportados(Me.dtAllProjects)
      Me.ProjectsGridControl.DataSource = Me.dtAllProjects
     Case "EMPTY"
      MessageBox.Show("No hay proyectos para migrar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Me.ImportSimpleButton.Enabled = False
      Me.ReloadSimpleButton.Enabled = True
     Case "FINISHED"
      Me.EnableButtons(True)
    End Select
   Catch ex As Exception
    MessageBox.Show(String.Format("CallBack_GralCallBackProjects: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Sub

  Private Sub EnableButtons(Enable As Boolean)
   Me.ReloadSimpleButton.Enabled = Enable
   Me.ImportSimpleButton.Enabled = Enable
  End Sub

  ''' <summary>
  ''' Marks each previously migrated project by PROJECTID. That is a string column, so Id 7 becomes
  ''' the filter PROJECTID = '7'. Import becomes DBNull, which ShownEditor and CheckProjects treat
  ''' as locked, and both status columns get the value 2. PROJECTID is the primary key, so at most
  ''' one row matches. A serialized project that is missing from the list is ignored.
  ''' </summary>
  Private Sub YaImportados(dtProjects As DataTable)
   If Me.ProjectsImported IsNot Nothing AndAlso Me.ProjectsImported.Count > 0 Then
    Me.ProjectsImported.ForEach(Sub(project)
                                 Dim query = $"PROJECTID = '{project.Id}'"
                                 Dim rows = dtProjects.Select(query)

                                 If rows.Length > 0 Then
                                  rows(0).Item("Import") = DBNull.Value
                                  rows(0).Item("ImportProject") = 2
                                  rows(0).Item("ImportData") = 2
                                  rows(0).Item("ImportMessage") = "IMPORTADO"
                                 End If
                                End Sub)
   End If
  End Sub

#End Region


  ''' <summary>
  ''' Run-wide sequence numbers for IdInterno on queued rows, shared by all projects and reset only
  ''' in ClearTables. Example: project A queues two new groups (1 and 2) and project B queues one
  ''' more (3). Conflicting or dropped rows take no number.
  ''' </summary>
  Private IdInternoGroup As Integer = 0
  Private IdInternoPuesto As Integer = 0
  Private IdInternoUsuario As Integer = 0

  ''' <summary>
  ''' Called at the start of each download. Unlike ClearVariables, it keeps dtAllProjects and
  ''' ListProjects, so the grid selection survives. It does not clear dtRelationGroupsUsers, but
  ''' ConfigRelation = True makes the next ObtenerRelaciones call that has rows replace it with a
  ''' fresh clone. The *Imported tables are emptied here and then replaced by fresh central reads.
  ''' </summary>
  Private Sub ClearTables()
   IdInternoGroup = 0
   IdInternoUsuario = 0
   IdInternoPuesto = 0

   Me.ConfigGroup = True
   Me.ConfigUser = True
   Me.ConfigPuesto = True
   Me.ConfigRelation = True
   Me.ConfigProject = True

   If Me.dtProjectsToImport IsNot Nothing Then Me.dtProjectsToImport.Rows.Clear()

   If Me.dtUsuariosToImport IsNot Nothing Then Me.dtUsuariosToImport.Rows.Clear()
   If Me.dtConflictosUsuarios IsNot Nothing Then Me.dtConflictosUsuarios.Rows.Clear()
   If Me.dtUsuariosImported IsNot Nothing Then Me.dtUsuariosImported.Clear()

   If Me.dtGruposToImport IsNot Nothing Then Me.dtGruposToImport.Rows.Clear()
   If Me.dtConflictosGrupos IsNot Nothing Then Me.dtConflictosGrupos.Rows.Clear()
   If Me.dtGruposImported IsNot Nothing Then Me.dtGruposImported.Clear()

   If Me.dtPuestosToImport IsNot Nothing Then Me.dtPuestosToImport.Rows.Clear()
   If Me.dtConflictosPuestos IsNot Nothing Then Me.dtConflictosPuestos.Rows.Clear()
   If Me.dtPuestosImported IsNot Nothing Then Me.dtPuestosImported.Clear()

   If Me.dtProducts IsNot Nothing Then Me.dtProducts.Rows.Clear()
  End Sub

  ''' <summary>
  ''' Runs on the thread passed to RunMethod by ImportSimpleButton_Click. The central users, groups
  ''' and puestos are fetched first, so every duplicate check compares against what DbMinetra
  ''' already holds. Each of those tables is renamed to DbMinetraDataBase, and the Obtener*
  ''' functions test that name to tell a central match from a match queued earlier in this run.
  ''' </summary>
  Private Sub GetDataProjects(CallBack As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
   ' One ProcessStatus is reused for every project. Progress therefore accumulates across the
   ' whole run, and each reachable project resets Status and MessageError when it starts.
   Dim Status As New ProcessStatus With {
    .TypeProcess = TypeProcess.Download,
    .Status = StatusProcess.Downloading,
    .Message = String.Empty
   }

   Dim counter As Integer = 0
   ' i is the position shown in the splash. It rises once per project and once more for a shared
   ' project, so with projects A (downloaded), B (shared) and C, C is reported as 4. j is the
   ' zero-based dtAllProjects index.
   Dim i As Integer = 0
   Dim j As Integer = 0

   Try
    ' Resets the Config* flags and IdInterno counters first, so this run's queues are rebuilt from
    ' its own first project.
    Me.ClearTables()

    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

    ' dtGruposImported and dtPuestosImported get no control columns here. ObtenerGrupos and
    ' ObtenerPuestos add ID and PROJECT_NAME to them when a central duplicate first turns up.
    ' dtUsuariosImported gets its columns in the first ObtenerUsuarios call.
    Me.dtUsuariosImported = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetAllUsuarioDbMinetra(LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
    Me.dtUsuariosImported.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase

    Me.dtGruposImported = LORVAVEX.PROCNASA.Classes.CLS_GROUP.GetAllGroups(LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
    Me.dtGruposImported.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase

    Me.dtPuestosImported = LORVAVEX.PROCNASA.Classes.CLS_PUESTO.GetAllPuestos(LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
    Me.dtPuestosImported.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase

    ' Clone copies the schema and the PROJECTID primary key but no rows; later projects of the
    ' same run append to this table.
    If Me.ConfigProject Then
     Me.ConfigProject = False
     Me.dtProjectsToImport = Me.dtAllProjects.Clone
    End If

    ' Recounted on the worker so the percentage matches the rows this loop actually walks.
    Me.TotalProjects = Me.dtAllProjects.Select("Import = true").Length

    If Me.dtAllProjects IsNot Nothing AndAlso Me.dtAllProjects.Rows.Count > 0 Then


     For j = 0 To Me.dtAllProjects.Rows.Count - 1

      ' Locked rows are skipped before the Boolean test, and a False row falls through without
      ' touching i.
      If Me.dtAllProjects.Rows(j).Item("Import") Is DBNull.Value Then Continue For

      If Me.dtAllProjects.Rows(j).Item("Import") = True Then
       counter = 1

       ' The PASSWORD* columns locate the project's own database, which is read for its groups,
       ' relations, puestos and users. The EBOOK* columns below are used only for satellites.
       Dim Server = CStr(dtAllProjects.Rows(j).Item("PASSWORDSERVER"))
       Dim PasswordPassword = CStr(dtAllProjects.Rows(j).Item("PASSWORDPASSWORD"))
       Dim User = CStr(dtAllProjects.Rows(j).Item("PASSWORDUSER"))
       Dim Database = CStr(dtAllProjects.Rows(j).Item("PASSWORDDATABASE"))

       Me.ProjectName = dtAllProjects.Rows(j)("PROJECTNAME")
       Me.ProjectId = dtAllProjects.Rows(j)("PROJECTID")
       Me.License = dtAllProjects.Rows(j)("LICENSESERIAL")

       Try
        i += 1

        ' When the server does not answer, none of the project's data is queued and the project is
        ' not added to dtProjectsToImport, so the import stage never sees it.
        If LORVAVEX.PROCNASA.DataAccess.SqlHelper.IsHostAvailable(Server, 2) Then

         With Status
          .Status = StatusProcess.Downloading
          .ProjectName = Me.ProjectName
          .StepProcess = StepProcess.Projects
          ' Progress counts whole projects. A downloaded project adds 0.2 here, 0.2 three times
          ' below and 0.2 after products, 1.0 in total; a shared project adds 0.2 + 0.6 + 0.2 =
          ' 1.0. With 3 selected projects and two finished, Progress is 2.0 and the bar reads 100
          ' * 2.0 / 3 = 66.
          .Progress += 0.2
          .Index = i
          .ProjectId = CInt(Me.ProjectId)
          .MessageError = String.Empty
         End With

         Me.SetProgressStatusDownload(Status)

         'Construir cadena de conexion
         Dim ConnectionString As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, PasswordPassword, Database)
         LORVAVEX.PROCNASA.[GLOBAL].CONFIG.PassConnectionString = ConnectionString

         counter += 1

         'Buscamos en la tabla de proyectos importados si existe el proyecto a importar
         Dim ConnectionStringFormat = String.Format("PASSWORDDATABASE = '{0}' AND PASSWORDSERVER = '{1}'",
                                                     Me.dtAllProjects.Rows(j)("PASSWORDDATABASE"), Me.dtAllProjects.Rows(j)("PASSWORDSERVER"))

         'Se consulta si ya se migro con anterioridad es proyecto seleccionado para migrar
         Dim rows = dtProjectsToImport.Select(ConnectionStringFormat)
         Dim query = dtProjectsToImport.Select(String.Format("PROJECTID = '{0}'", dtAllProjects.Rows(j)("PROJECTID")))

         ' A project counts as shared when a project queued earlier in this run has the same
         ' PASSWORDDATABASE and PASSWORDSERVER. Its groups, relations, puestos and users are then
         ' already queued under that earlier project. Only the project row is added, and Progress
         ' jumps by the three data steps at once (0.6).
         If rows IsNot Nothing AndAlso rows.Length > 0 Then

          With Status
           .Progress += 0.6
          End With
          Me.SetProgressStatusDownload(Status)

          'Si existe en la tabla de proyectos importados nos e descarga nada de informacion
          'Se actualiza el estado del listado que cada proyecto ya se migro anteriormente
          'Es Visual
          Me.dtProjectsToImport.ImportRow(dtAllProjects.Rows(j))
          ' Compartido is set on the copy that ImportRow just made in the queue, not on the
          ' dtAllProjects row shown in the grid.
          Dim rows_ = Me.dtProjectsToImport.Select(String.Format("PROJECTID = '{0}'", dtAllProjects.Rows(j)("PROJECTID")))
          If rows_.Length > 0 Then rows_(0)("Compartido") = "SI"

          'Se avanza en contador para cada paso realizado
          'Es visual
          i += 1
         Else

          'Aqui en el proyecto exite y se deben seleccionar los datos para obtener la informacion del proyecto
          'Descargar grupos
          Dim ImportGroups As Boolean =
         Me.ObtenerGrupos(LORVAVEX.PROCNASA.Classes.CLS_GROUP.GetAllGroups(ConnectionString))

          'Es Visual
          With Status
           .Progress += 0.2
          End With
          Me.SetProgressStatusDownload(Status)

          'Descargar Relaciones entre usuarios grupos
          Dim ImportRelations As Boolean =
           Me.ObtenerRelaciones(LORVAVEX.PROCNASA.Classes.CLS_GROUP.GetAllRelations(ConnectionString))

          'Descargar puestos
          Dim ImportPuesto As Boolean =
           Me.ObtenerPuestos(LORVAVEX.PROCNASA.Classes.CLS_PUESTO.GetAllPuestos(ConnectionString))

          'Es Visual
          With Status
           .Progress += 0.2
          End With
          Me.SetProgressStatusDownload(Status)

          'Descargar Usuarios
          Dim ImportUsers As Boolean =
           Me.ObtenerUsuarios(LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetAllUsuario_(ConnectionString))

          'Es Visual
          With Status
           .Progress += 0.2
          End With
          Me.SetProgressStatusDownload(Status)

          Dim ImportData = (ImportGroups OrElse ImportPuesto OrElse ImportRelations) Or (ImportUsers)

          'Actualizar Estado del listadod e proyectos
          'es Visual
          Me.dtProjectsToImport.ImportRow(dtAllProjects.Rows(j))
          ' Compartido = NO marks the project whose data was actually downloaded. Shared projects
          ' queued after it point at the same database.
          Dim rows_ = Me.dtProjectsToImport.Select(String.Format("PROJECTID = '{0}'", dtAllProjects.Rows(j)("PROJECTID")))
          If rows_.Length > 0 Then rows_(0)("Compartido") = "NO"

         End If

         'Descargar productos y satelites del proyecto
         Try

          ' TableProducts matches satellites against this catalog. Any failure in this block is
          ' reported on the project's row, and the project still reaches the final products step.
          Me.AllProducts =
           LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsProcess.GetProducts(New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
                                                                               .Id = CInt(Me.ProjectId),
                                                                               .LicenseSerial = Me.License})

          'Configuraciones para conexion a las bases de datos
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem = dtAllProjects.Rows(j)("EBOOKDATABASE")
          ' GetSatellites takes no connection argument, and these globals are assigned before
          ' CLS_SatelliteBAL is created and queried. When the eBook server does not answer, no
          ' product rows are added and no error is reported; the project still reaches the final
          ' products step.
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Username = dtAllProjects.Rows(j)("EBOOKUSER")
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Server = dtAllProjects.Rows(j)("EBOOKSERVER")
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Password = dtAllProjects.Rows(j)("EBOOKPASSWORD")
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial = Me.License

          'Validar si se logra conectar con la base de datos
          If LORVAVEX.PROCNASA.DataAccess.SqlHelper.IsHostAvailable(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Server, 5) Then

           Dim eProductsBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
           Dim eProducts = eProductsBAL.GetSatellites
           ' TableProducts catches its own exceptions. A failure while matching satellites shows a
           ' message box but does not mark this project as failed.
           TableProducts(eProducts, CInt(ProjectId), Me.ProjectName)

          End If

         Catch ex As Exception
          ' A failure here sets Fail and MessageError on the shared Status. The products event
          ' that follows then carries the error, and the handler updates both status cells
          ' whenever MessageError is set.
          Console.WriteLine("Error ---> " & ex.Message)
          Status.Status = StatusProcess.Fail
          Status.MessageError = String.Format("GetDataProjects: {0}", ex.Message)
         End Try

         'Es visual
         With Status
          .Progress += 0.2
          .StepProcess = StepProcess.Products
         End With

         'Es visual
         Me.SetProgressStatusDownload(Status)

        Else
         'No hay conexion con la base de datos

         'Es visual
         With Status
          ' For an unreachable server, Progress is forced to i, the project's position, instead of
          ' being advanced by steps. If the first project is unreachable, Progress becomes 1.0.
          ' The error text makes the handler mark both status cells as failed.
          .Status = StatusProcess.Fail
          .Index = i
          .Progress = i
          .ProjectId = CInt(Me.ProjectId)
          .MessageError = "No se pudo conectar con el servidor"
         End With

         Me.SetProgressStatusDownload(Status)

        End If

       Catch ex As Exception
        ' An exception anywhere in this project rounds Progress up to a whole project, so 1.4
        ' becomes 2.0 and the bar does not lag for the rest of the run. Index takes the zero-based
        ' j here, not i. The loop then moves on to the next project, and the queues keep whatever
        ' this project added before it failed.
        With Status
         .Status = StatusProcess.Fail
         .Index = j
         .Progress = Math.Ceiling(.Progress)
         .ProjectId = CInt(Me.ProjectId)
         .MessageError = String.Format("GetDataProjects: {0}", ex.Message)
        End With
        Me.SetProgressStatusDownload(Status)
       End Try

      End If
     Next

     ' FINISHED is raised only when dtAllProjects has rows, and only FINISHED starts the import.
     ' HIDELOADING from the Finally block follows it.
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
    End If

   Catch ex As Exception
    ' An exception outside the per-project try, such as one while reading the central tables, ends
    ' the whole download. The worker raises CANCELLED or ERROR and no FINISHED, so nothing is
    ' imported.
    If CallBack.CancellationPending Then
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
    Else
     With Status
      .Status = StatusProcess.Fail
      .Index = i
      .Progress = Math.Ceiling(.Progress)
      .ProjectId = CInt(Me.ProjectId)
      .MessageError = String.Format("GetDataProjects: {0}", ex.Message)
     End With
     CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = Status.MessageError})
    End If
   Finally
    CallBack.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
   End Try
  End Sub

  ''' <summary>
  ''' Runs the UI side of the download. Only FINISHED hands over to the import stage. It also
  ''' re-enables the buttons at once, even while the import thread it just started is still running.
  ''' </summary>
  Private Sub CallBack_DownloadData(sender As Object, e As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse)
   Try
    Select Case e.Response.StepCustom
     Case "ERROR"
      Me.SplashDownload.Hide()
      MessageBox.Show(String.Format("Error: {0}", e.Response.StrValue), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Me.EnableButtons(True)
     Case "PROGRESS_DOWNLOAD"
      ' Status.Progress counts whole projects, so the bar shows 100 * Progress / TotalProjects,
      ' and Math.Max stops a zero total from dividing by zero. Example: 3 projects at Progress 1.4
      ' give CInt(46.67) = 47. Events for a PROJECTID that is not in the grid are ignored,
      ' including the splash update.
      Dim Status As ProcessStatus = TryCast(e.Response.Obj, ProcessStatus)
      Dim rows = Me.dtAllProjects.Select(String.Format("PROJECTID = '{0}'", Status.ProjectId))
      If rows IsNot Nothing AndAlso rows.Length > 0 Then
       Dim Row = rows(0)

       Me.SplashDownload.SetDescription(String.Format("Descargando {0}/{1}", Status.Index, Me.TotalProjects))
       Me.SplashDownload.SetProgressValue(CInt(100 * Status.Progress / Math.Max(1, Me.TotalProjects)))

       'Cambio de estado en el Grid
       If String.IsNullOrWhiteSpace(Status.MessageError) Then

        ' Without an error, only the cell for the current stage changes: Projects events go to
        ' ImportGridColumn and Products events to DataGridColumn.
        Select Case Status.StepProcess
         Case StepProcess.Projects
          Me.UpdateRow(Row, Me.ImportGridColumn.FieldName, Status)

         Case StepProcess.Products
          Me.UpdateRow(Row, Me.DataGridColumn.FieldName, Status)

        End Select

       Else
        ' With an error, both cells get the failed status and the message column shows
        ' MessageError.
        Me.UpdateRow(Row, Me.ImportGridColumn.FieldName, Status)
        Me.UpdateRow(Row, Me.DataGridColumn.FieldName, Status)
       End If
      End If

     Case "CANCELLED"
      MessageBox.Show("Importación cancelada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)

     Case "SHOWLOADING"
      Me.EnableButtons(False)
      Me.SplashDownload.SetProgressValue(0)
      Me.SplashDownload.SetDescription(String.Format("Descargando {0}: {1}/{2}", e.Response.StrValue, e.Response.IntValue + 1, TotalProjects))
      Me.SplashDownload.Show()

     ' HIDELOADING is ignored here; the download splash closes only on FINISHED or ERROR.
     Case "HIDELOADING"

     ' The import starts only when the download queued at least one project; otherwise the run
     ' ends here with the splash hidden.
     Case "FINISHED"
      Me.SplashDownload.Hide()

      If Me.dtProjectsToImport IsNot Nothing AndAlso Me.dtProjectsToImport.Rows.Count > 0 Then
       'Aqui importamos la informacion en caso de que exista algun registro para importar
       Me.CallBackImport.RunMethod(New Threading.Thread(Sub()
                                                         Me.ImportDataToDbMinetra(CallBackImport)
                                                        End Sub))
      End If

      Me.EnableButtons(True)
    End Select
   Catch ex As Exception
    MessageBox.Show(String.Format("CallBack_DownloadData: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try

  End Sub

  ''' <summary>
  ''' Adds the bookkeeping columns that the queues and the import read. IdInterno is untyped, so
  ''' String; PROJECT_ID is optional; NewId holds the id assigned in DbMinetra; ID is added only
  ''' when the source lacks it. This must run before the Config* clone so the cloned queue and
  ''' conflict tables carry the same columns. Calling it twice on one table would add PROJECT_NAME
  ''' again, which a DataTable rejects.
  ''' </summary>
  Private Sub AddControlColumns(ByRef Table As DataTable, Optional IdProject As Boolean = True)
   Table.Columns.Add("IdInterno")
   If IdProject Then Table.Columns.Add("PROJECT_ID", GetType(Integer))
   Table.Columns.Add("PROJECT_NAME", GetType(String))
   Table.Columns.Add("NewId", GetType(Integer))

   If Not Table.Columns.Contains("ID") Then Table.Columns.Add("ID", GetType(Integer))
  End Sub

  ''' <summary>
  ''' Groups are duplicates when GROUP_NAME and GROUP_DESCRIPTION both match. The queue is searched
  ''' only when the central search finds nothing, so a group already in DbMinetra never also matches
  ''' a queued copy. A match whose existing row is named Grupo Default is dropped silently. The
  ''' function returns True when this project recorded at least one conflict.
  ''' </summary>
  Private Function ObtenerGrupos(ListGroups As DataTable) As Boolean
   Dim Conflict As Boolean

   If ListGroups IsNot Nothing AndAlso ListGroups.Rows.Count > 0 Then
    AddControlColumns(ListGroups)

    If Me.ConfigGroup Then
     Me.ConfigGroup = False
     ' Clone takes the schema of the first project's table, with the control columns already
     ' added; later projects' rows are copied in by ImportRow.
     Me.dtGruposToImport = ListGroups.Clone
     Me.dtConflictosGrupos = ListGroups.Clone
    End If

    For Each row As DataRow In ListGroups.Rows
     row("PROJECT_NAME") = Me.ProjectName
     ' PROJECT_ID is an Integer column, so the string ProjectId is converted on assignment; the
     ' import later selects rows by this value.
     row("PROJECT_ID") = Me.ProjectId

     'Buscar Conflictos 

     'Revisar tabla de grupos importados
     Dim query = String.Format("GROUP_NAME = '{0}' AND GROUP_DESCRIPTION = '{1}'", row("GROUP_NAME"), row("GROUP_DESCRIPTION"))
     Dim rows = Me.dtGruposImported.Select(query)

     If rows.Length = 0 Then

      'Revisar tabla de grupos por importar
      rows = Me.dtGruposToImport.Select(query)

     End If


     If rows.Length > 0 Then

      'Condiciones por Conflicto
      If rows(0)("GROUP_NAME") <> "Grupo Default" Then

       ' Every existing match goes into dtConflictosGrupos first and the incoming row is added
       ' after them, so each conflict lists the existing rows and then the new one. Central rows
       ' are tagged with ID from CVE_ENC and PROJECT_NAME DBMINETRA. Queued rows get the same tags
       ' only when the queue schema has CVE_ENC.
       For Each row_ In rows

        'Si es un grupo que ya existe clonarlo en la tabla de grupos sqlserver
        If rows(0).Table.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase Then

         If Not Me.dtGruposImported.Columns.Contains("ID") Then
          Me.dtGruposImported.Columns.Add("ID", GetType(Integer))
          Me.dtGruposImported.Columns.Add("PROJECT_NAME", GetType(String))
         End If

         ' This writes into the central row itself, so the ID and the "DBMINETRA" marker stay on
         ' dtGruposImported for the rest of the run.
         row_("ID") = row_("CVE_ENC")
         row_("PROJECT_NAME") = "DBMINETRA"

        Else
         If Me.dtGruposToImport.Columns.Contains("CVE_ENC") Then
          row_("ID") = row_("CVE_ENC")
          row_("PROJECT_NAME") = "DBMINETRA"
         End If
        End If

        Me.dtConflictosGrupos.ImportRow(row_)
        Conflict = True
       Next
       Me.dtConflictosGrupos.ImportRow(row)
      End If

     Else
      ' With no match, the row is numbered and queued for import under this project.
      Me.IdInternoGroup += 1
      row("IdInterno") = Me.IdInternoGroup
      Me.dtGruposToImport.ImportRow(row)
     End If
    Next
   End If

   Return Conflict
  End Function

  ''' <summary>
  ''' Puestos are duplicates on CVEPUESS alone. A duplicate with the same DESPUESS is dropped
  ''' without a conflict, and so is any duplicate whose existing key is SIST. Only a different
  ''' description records a conflict. Example: incoming ADM/Admin against central ADM/Admin is
  ''' dropped, while ADM/Ventas against it is a conflict.
  ''' </summary>
  Private Function ObtenerPuestos(ListPuestos As DataTable) As Boolean
   Dim Conflict As Boolean

   If ListPuestos IsNot Nothing AndAlso ListPuestos.Rows.Count > 0 Then
    'Agregar columnas de control
    AddControlColumns(ListPuestos)
    If Me.ConfigPuesto Then
     Me.ConfigPuesto = False
     Me.dtPuestosToImport = ListPuestos.Clone
     Me.dtConflictosPuestos = ListPuestos.Clone
    End If

    For Each row As DataRow In ListPuestos.Rows
     row("PROJECT_NAME") = Me.ProjectName
     row("PROJECT_ID") = Me.ProjectId

     'Buscar Conflictos 

     'Revisar tabla de puestos importados
     Dim query = String.Format("CVEPUESS = '{0}'", row("CVEPUESS"))
     Dim rows = Me.dtPuestosImported.Select(query)

     If rows.Length = 0 Then

      'Revisar tabla de puestos por importar
      rows = Me.dtPuestosToImport.Select(query)

     End If

     If rows IsNot Nothing AndAlso rows.Length > 0 Then

      'Condiciones por Conflicto
      If rows(0)("DESPUESS") <> row("DESPUESS") Then
       If rows(0)("CVEPUESS") <> "SIST" Then
        For Each row_ In rows

         'Si es un puesto que ya existe clonarlo en la tabla de puestos sqlserver
         If rows(0).Table.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase Then

          If Not Me.dtPuestosImported.Columns.Contains("ID") Then
           Me.dtPuestosImported.Columns.Add("ID", GetType(Integer))
           Me.dtPuestosImported.Columns.Add("PROJECT_NAME", GetType(String))
          End If

          row_("ID") = row_("CVE_ENC")
          row_("PROJECT_NAME") = "DBMINETRA"
         Else
          If Me.dtPuestosToImport.Columns.Contains("CVE_ENC") Then
           row_("ID") = row_("CVE_ENC")
           row_("PROJECT_NAME") = "DBMINETRA"
          End If
         End If
         Me.dtConflictosPuestos.ImportRow(row_)
         Conflict = True
        Next

        Me.dtConflictosPuestos.ImportRow(row)

       End If

      End If
     Else
      Me.IdInternoPuesto += 1
      row("IdInterno") = Me.IdInternoPuesto
      Me.dtPuestosToImport.ImportRow(row)

     End If
    Next
   End If
   Return Conflict
  End Function

  ''' <summary>
  ''' Relations are queued without any duplicate check. Every row of every downloaded project is
  ''' appended to dtRelationGroupsUsers with that project's id and name, and PROJECT_ID is added
  ''' untyped here, unlike in the other queues. The import stage looks up each user's relation by
  ''' USER_ID and PROJECT_ID.
  ''' </summary>
  Private Function ObtenerRelaciones(ListRelation As DataTable) As Boolean
   Dim ExistRelation As Boolean
   If ListRelation IsNot Nothing AndAlso ListRelation.Rows.Count > 0 Then
    ListRelation.Columns.Add("PROJECT_ID")
    ListRelation.Columns.Add("PROJECT_NAME")

    If Me.ConfigRelation Then
     Me.ConfigRelation = False
     Me.dtRelationGroupsUsers = ListRelation.Clone
    End If

    For Each row As DataRow In ListRelation.Rows
     row("PROJECT_NAME") = Me.ProjectName
     row("PROJECT_ID") = Me.ProjectId
     Me.dtRelationGroupsUsers.ImportRow(row)
    Next

    ' Fills PROJECT_ID on any queued relation row that still lacks one, using the current project.
    For Each row As DataRow In Me.dtRelationGroupsUsers.Rows
     If row("PROJECT_ID") Is DBNull.Value Then
      row("PROJECT_ID") = ProjectId
     End If
    Next

   End If
   Return ExistRelation
  End Function

  ''' <summary>
  ''' Users are duplicates on INICPW. Emails are lowercased first, so case alone never creates a
  ''' conflict. Matches on "LORVAVEX" or "DEMO", or with the same email, are dropped without a
  ''' conflict entry. A different email puts the existing rows and the incoming row into
  ''' dtConflictosUsuarios.
  ''' </summary>
  Private Function ObtenerUsuarios(ListUsuarios As DataTable) As Boolean
   Dim Conflicts As Boolean

   If ListUsuarios IsNot Nothing AndAlso ListUsuarios.Rows.Count > 0 Then
    'Agregar columnas de control
    AddControlColumns(ListUsuarios)

    Try
     If Me.ConfigUser Then
      Me.ConfigUser = False
      Me.dtUsuariosToImport = ListUsuarios.Clone
      Me.dtConflictosUsuarios = ListUsuarios.Clone
      ' The first project's call also gives the central users IdInterno, PROJECT_NAME, NewId and
      ' ID, but no PROJECT_ID. The ID/PROJECT_NAME branch below therefore finds ID already present
      ' on central rows.
      AddControlColumns(Me.dtUsuariosImported, False)
     End If

     For Each row As DataRow In ListUsuarios.Rows

      Dim ProjectPermit As New CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit
      ProjectPermit.GetProjectPermitions(row("INICPW")) 'Retorna Proyectos

      row("PROJECT_NAME") = Me.ProjectName
      row("PROJECT_ID") = Me.ProjectId
      row("EMAIL") = row("EMAIL").ToString.ToLower

      'Buscar Conflictos 
      'Revisar tabla de usuarios yaimportados
      Dim query = String.Format("INICPW = '{0}'", row("INICPW"))
      Dim rows = Me.dtUsuariosImported.Select(query)

      If rows.Length = 0 Then

       'Revisar tabla de usuarios por importar
       rows = Me.dtUsuariosToImport.Select(query)
      End If

      If rows IsNot Nothing AndAlso rows.Length > 0 Then

       Dim Inicpw As String = rows(0)("INICPW")

       If Inicpw <> "LORVAVEX" AndAlso Inicpw <> "DEMO" Then

        'Condiciones por Conflicto
        'Las iniciales del usuario a importar ya existen
        'en otro usuario con diferente informacion
        If rows(0)("EMAIL") <> row("EMAIL") Then

         For Each row_ In rows
          'Si es un usuario que ya existe clonarlo en la tabla de usuario sqlserver
          If rows(0).Table.TableName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase Then

           If Not Me.dtUsuariosImported.Columns.Contains("ID") Then
            Me.dtUsuariosImported.Columns.Add("ID", GetType(Integer))
            Me.dtUsuariosImported.Columns.Add("PROJECT_NAME", GetType(String))
           End If

           row_("ID") = row_("CVE_ENC")
           row_("PROJECT_NAME") = "DBMINETRA"
          Else
           If Me.dtUsuariosToImport.Columns.Contains("CVE_ENC") Then
            row_("ID") = row_("CVE_ENC")
            row_("PROJECT_NAME") = "DBMINETRA"
           End If
          End If

          Me.dtConflictosUsuarios.ImportRow(row_)
          Conflicts = True
         Next

         Me.dtConflictosUsuarios.ImportRow(row)
        End If
       End If
      Else
       Me.IdInternoUsuario += 1
       row("IdInterno") = Me.IdInternoUsuario
       Me.dtUsuariosToImport.ImportRow(row)
      End If
     Next
    Catch ex As Exception
     ' An exception stops processing this project's remaining users. Users queued before it stay
     ' queued, and the function returns the conflicts found so far.
     MessageBox.Show(String.Format("Import: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try

   End If
   Return Conflicts
  End Function

  ''' <summary>
  ''' Walks dtProjectsToImport in order. For each project it saves the project, then its groups,
  ''' puestos, users and products, and each step adds 0.2 to Progress, 1.0 per project. A failure
  ''' inside one project shows a message box and the loop moves on to the next project. Steps
  ''' already saved for the failed project stay saved.
  ''' </summary>
  Private Sub ImportDataToDbMinetra(Callback As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack)
   Try

    Dim counter As Integer = 0
    'Iniciar proceso de importacion 

    Dim DbMinetraWS = New CoreFoundation.DbMinetraWS.Service
    ' This local ProjectBAL hides the field of the same name for the rest of the method.
    Dim ProjectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

    'Es visual
    Callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

    If dtProjectsToImport IsNot Nothing AndAlso dtProjectsToImport.Rows.Count > 0 Then

     ' Shared projects are counted too, so the splash total can exceed the number of databases
     ' actually read.
     Me.TotalProjects = dtProjectsToImport.Rows.Count
     Dim Status As New ProcessStatus With {
      .TypeProcess = TypeProcess.Import,
      .Message = String.Empty,
      .MessageError = String.Empty,
      .Progress = 0
     }

     For Each row As DataRow In dtProjectsToImport.Rows
      Try
       counter += 1

       Me.ProjectInfo = ProjectBAL.GetEntityObject(row)

       With Status
        .Status = StatusProcess.Processing
        .ProjectName = Me.ProjectInfo.ConfigurationName
        .StepProcess = StepProcess.Projects
        .Index = counter
        .ProjectId = Me.ProjectInfo.Id
        .MessageError = String.Empty
       End With

       'Es Visual
       Me.SetProgressStatusImport(Status)

       'Save Project
       Dim ProjectId As Integer

       If Me.ProjectInfo IsNot Nothing Then

        With Me.ProjectInfo
         ' The stored project is pointed at the central DbMinetra connection settings before it
         ' is saved.
         .MinetraDatabase = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraDataBase
         .MinetraPassword = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraPassword
         .MinetraServer = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraServer
         .MinetraUser = LORVAVEX.PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraUser
        End With


        ' SaveProjectsLocal returns the new Consecutivo. Only a positive value is sent to the web
        ' service and written back to the queued row.
        ProjectId = ProjectBAL.SaveProjectsLocal(Me.ProjectInfo, Me.License)

        If ProjectId > 0 Then
         Me.ProjectInfo.Consecutivo = ProjectId

         'Actualizar informacion del proyecto en el webservice
         ProjectBAL.SaveProjectsWS(Me.ProjectInfo)

         row("Consecutivo") = ProjectId
        End If

       End If

       ' The test reads ProjectInfo.Consecutivo, not the save result. A project whose row already
       ' carried a positive CONSECUTIVO therefore continues even when SaveProjectsLocal returned
       ' 0. With Consecutivo 0, the project's data is skipped and no further progress is added, so
       ' the bar stays below 100.
       If Me.ProjectInfo.Consecutivo > 0 Then

        With Status
         .Status = StatusProcess.Success
         .StepProcess = StepProcess.Projects
         .Progress += 0.2
        End With

        'Es Visual
        Me.SetProgressStatusImport(Status)

        If Me.dtGruposToImport IsNot Nothing AndAlso Me.dtGruposToImport.Rows.Count > 0 Then

         ' PROJECT_ID is an Integer column, and the quoted value in the filter is converted for
         ' the comparison. Shared projects find no rows here, because their groups were queued
         ' under the project that downloaded them.
         Dim rows = Me.dtGruposToImport.Select(String.Format("PROJECT_ID = '{0}'", Me.ProjectInfo.Id))

         If rows IsNot Nothing AndAlso rows.Count > 0 Then

          For Each row_ In rows
           If row_("PROJECT_ID") = Me.ProjectInfo.Id Then
            Try
             Dim eGroup = LORVAVEX.PROCNASA.Classes.CLS_GROUP.GetEntityObject(row_)
             ' A positive id is stored in NewId. A result of 0 or less leaves NewId as DBNull, and
             ' an exception stores 0.
             Dim Response = eGroup.SaveInDbMinetra(Me.ProjectInfo.Id, Me.ProjectInfo.LicenseSerial)

             If Response > 0 Then row_("NewId") = Response

            Catch ex As Exception
             row_("NewId") = 0
            End Try
           End If
          Next

         End If
        End If

        'Es Visual
        With Status
         .Status = StatusProcess.Success
         .StepProcess = StepProcess.Groups
         .Progress += 0.2
        End With

        Me.SetProgressStatusImport(Status)

        'Buscar PuestoDs que pertecen al proyecto
        If Me.dtPuestosToImport IsNot Nothing AndAlso Me.dtPuestosToImport.Rows.Count > 0 Then

         Dim rows = Me.dtPuestosToImport.Select(String.Format("PROJECT_ID = '{0}'", Me.ProjectInfo.Id))

         If rows.Length > 0 Then
          For Each row_ In rows
           Try
            Dim ePuestoD = LORVAVEX.PROCNASA.Classes.CLS_PUESTO.GetEntityObject(row_)
            ' Puestos are saved with the license only, without the project id that groups receive;
            ' NewId follows the same rule as for groups.
            Dim Response = ePuestoD.SaveInDbMinetra(Me.License)

            If Response > 0 Then row_("NewId") = Response

           Catch ex As Exception
            row_("NewId") = 0
           End Try
          Next
         End If
        End If

        'Es Visual
        With Status
         .Status = StatusProcess.Success
         .StepProcess = StepProcess.Puess
         .Progress += 0.2
        End With
        Me.SetProgressStatusImport(Status)

        'Buscar Usuarios que pertecen al proyecto para realizar la importacion a la base de datos
        If Me.dtUsuariosToImport IsNot Nothing AndAlso Me.dtUsuariosToImport.Rows.Count > 0 Then

         ' Each user is matched to its relation rows by its ID and project. The ID copied from the
         ' downloaded user must therefore equal USER_ID in that project's relations.
         Dim rows = Me.dtUsuariosToImport.Select(String.Format("PROJECT_ID = '{0}'", Me.ProjectInfo.Id))
         For Each row_ In rows

          'Setear Grupo
          Dim eUsuario As LORVAVEX.PROCNASA.Classes.CLS_USUARIO = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetEntityObject(row_)
          Dim queryRelationGroupsUsers = String.Format("USER_ID = '{0}' AND PROJECT_ID = '{1}'", row_("ID"), row_("PROJECT_ID"))

          'Relacion de relaciones
          Dim rowsRelations = Me.dtRelationGroupsUsers.Select(queryRelationGroupsUsers)

          'GroupId
          Dim queryGroupName = String.Format("GROUP_NAME = '{0}'", row_("GROUP_NAME"))

          'Buscar el grupo entre los importados si no existe obtener un grupo por defecto
          Dim row__ = Me.dtGruposImported.Select(queryGroupName)

          ' The group is resolved in this order. A central group with the same GROUP_NAME gives
          ' its CVE_ENC. Otherwise a queued group gives its NewId when that is positive. A name
          ' found in neither table falls back to group 1. A queued group whose NewId is 0 or unset leaves
          ' GroupId as GetEntityObject set it.
          If row__.Length > 0 Then
           eUsuario.GroupId = row__(0)("CVE_ENC")
          Else
           Dim rows_ = Me.dtGruposToImport.Select(queryGroupName)
           If rows_.Length > 0 Then
            If rows_(0)("NewId") IsNot DBNull.Value AndAlso rows_(0)("NewId") > 0 Then
             eUsuario.GroupId = rows_(0)("NewId")
            End If
           Else
            eUsuario.GroupId = 1
           End If
          End If

          'Puesto 
          Dim queryPuestoDName = String.Format("CVEPUESS='{0}'", row_("CVEPUESS"))
          ' The puesto is resolved like the group. A central match on CVEPUESS gives CVE_ENC, a
          ' queued match gives its NewId when positive, and a key found in neither table falls
          ' back to 1.
          Dim row___ = Me.dtPuestosImported.Select(queryPuestoDName)

          If row___.Length > 0 Then
           eUsuario.Puesto = row___(0)("CVE_ENC")
          Else
           Dim rows_ = Me.dtPuestosToImport.Select(queryPuestoDName)
           If rows_.Length > 0 Then
            If rows_(0)("NewId") IsNot DBNull.Value AndAlso rows_(0)("NewId") > 0 Then
             eUsuario.Puesto = rows_(0)("NewId")
            End If
           Else
            eUsuario.Puesto = 1
           End If
          End If

          Try

           ' A user is imported only when both ids are positive; otherwise NewId becomes 0 and no
           ' relation is recorded.
           If eUsuario.GroupId > 0 And eUsuario.Puesto > 0 Then

            ' The first relation row for the user is passed along. For a user with no relation
            ' row, the index throws and the catch records NewId 0.
            Dim UserId As Integer = eUsuario.ImportToDbMinetra(rowsRelations(0), Me.License)

            If UserId > 0 Then
             row_("NewId") = UserId

             'Actualizar informacion en bitacora como comentarios del proyecto importado info-> Registrado en la BD Proyecto X
             Dim CommentsProject() As String = {rowsRelations(0).Item("GROUP_ID"), rowsRelations(0).Item("CREATE_DATE"), rowsRelations(0).Item("CREATE_USER")}
             ' Records the imported user with its Iniciales, eUsuario.ID, the new UserId, the
             ' project id and License.
             Dim RelationId As Integer = LORVAVEX.PROCNASA.Classes.CLS_DBMINETRA.SaveRelationImport(eUsuario.Iniciales, eUsuario.ID, 0, UserId, Me.ProjectInfo.Id, Me.License)
            End If
           Else
            row_("NewId") = 0 'El usuario NO se migro debido a que el grupo o puesto especificado no existe
           End If

          Catch ex As Exception
           row_("NewId") = 0
          End Try

         Next

        End If

        'Es Visual
        With Status
         .Status = StatusProcess.Success
         .StepProcess = StepProcess.Users
         .Progress += 0.2
        End With

        Me.SetProgressStatusImport(Status)

        Threading.Thread.Sleep(100)

        'Es Visual
        With Status
         .Status = StatusProcess.Processing
         .StepProcess = StepProcess.Products
        End With
        Me.SetProgressStatusImport(Status)

        Dim eProduct As New CLS_ProductoSatelliteBAL

        ' Products were stamped with the project id as text, so this quoted filter matches them
        ' directly. The global ProjectCode and LicenseSerial are set before SaveByName, which
        ' takes only the product entity.
        If dtProducts IsNot Nothing AndAlso Me.dtProducts.Rows.Count > 0 Then
         Dim rows = Me.dtProducts.Select(String.Format("PROJECTID = '{0}'", Me.ProjectInfo.Id))
         If rows.Length > 0 Then
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode = Me.ProjectInfo.Id
          LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial = Me.ProjectInfo.LicenseSerial

          For Each row_ In rows
           Try
            'Save Product
            Dim Response = eProduct.SaveByName(eProduct.GetEntityObject(row_))
            ' Imported holds the StatusProcess result for each product, and ID holds the new id or
            ' 0. On an exception, Imported keeps the 0 that TableProducts set.
            row_("Imported") = If(Response > 0, StatusProcess.Success, StatusProcess.Fail)
            row_("ID") = If(Response > 0, Response, 0)
           Catch ex As Exception
            row_("ID") = 0
           End Try
          Next
         End If
        End If

        'Es Visual
        With Status
         .Status = StatusProcess.Success
         .StepProcess = StepProcess.Products
         .Progress += 0.2
         .Message = "IMPORTACION COMPLETA"
        End With
        Me.SetProgressStatusImport(Status)

       End If

      Catch ex As Exception
       ' The message is shown from the worker, and the loop continues with the next queued
       ' project.
       MessageBox.Show("Error" & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      End Try

     Next

    Else
     MessageBox.Show($"No hay datos para importar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End If

    'Es Visual
    Callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})

   Catch ex As Exception
    ' An exception outside the per-project loop ends the import with CANCELLED or ERROR. FINISHED
    ' is not sent, so the serialized project list is not refreshed and Complete stays False.
    If Me.CallBackImport.CancellationPending Then
     'Es Visual
     Callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
    Else
     'Es Visual
     Callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = String.Format("ImportData: {0}", ex.Message)})
    End If
   Finally
    'Es Visual
    Callback.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
   End Try
  End Sub

  ''' <summary>
  ''' Becomes True when the import FINISHED handler has refreshed the serialized projects.
  ''' </summary>
  Public Property Complete As Boolean = False

  ''' <summary>
  ''' Runs the UI side of the import. PROGRESS_IMPORT follows the same rules as the download
  ''' handler, except that Products events also pass Enable = True to UpdateRow.
  ''' </summary>
  Private Sub CallBack_ImportData(sender As Object, e As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponse)
   Try
    Select Case e.Response.StepCustom
     Case "ERROR"
      MessageBox.Show(String.Format("Error: {0}", e.Response.StrValue), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
     Case "CANCELLED"
      MessageBox.Show(String.Format("La importación fue cancelada "), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)

     Case "SHOWLOADING"
      Me.SplashImport.SetProgressValue(0)
      Me.SplashImport.SetDescription(String.Format("Importando {0}/{1}", e.Response.IntValue + 1, TotalProjects))
      Me.SplashImport.Show()

     Case "HIDELOADING"
      Me.SplashImport.Hide()

     Case "PROGRESS_IMPORT"
      Dim Status As ProcessStatus = TryCast(e.Response.Obj, ProcessStatus)
      Dim rows = Me.dtAllProjects.Select(String.Format("PROJECTID = '{0}'", Status.ProjectId))
      If rows IsNot Nothing AndAlso rows.Length > 0 Then
       Dim Row = rows(0)

       Me.SplashImport.SetDescription(String.Format("Importanto {0}/{1}", Status.Index, Me.TotalProjects))
       ' With 2 queued projects, one finished and the next through its groups (Progress 1.4), the
       ' bar shows CInt(100 * 1.4 / 2) = 70.
       Me.SplashImport.SetProgressValue(CInt(100 * Status.Progress / Math.Max(1, Me.TotalProjects)))

       If String.IsNullOrWhiteSpace(Status.MessageError) Then

        Select Case Status.StepProcess
         Case StepProcess.Projects
          Me.UpdateRow(Row, Me.ImportGridColumn.FieldName, Status)

         Case StepProcess.Products
          ' Enable = True makes UpdateRow set the ImportarGridColumn field to DBNull. The products
          ' step sends two Products events, Processing and then Success, so this runs twice per
          ' project.
          Me.UpdateRow(Row, Me.DataGridColumn.FieldName, Status, True)

        End Select

       Else
        Me.UpdateRow(Row, Me.ImportGridColumn.FieldName, Status)
        Me.UpdateRow(Row, Me.DataGridColumn.FieldName, Status)
       End If
      End If

     Case "FINISHED"
      ' Rereads the projects for the serial key and serializes them when any come back.
      ' LoadProjects gets its list of migrated projects from ProjectBAL.DeserializeProjects.
      Dim Projects = Me.ProjectBAL.GetProjects(Me.LicenseInfo.SerialKey)
      If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
       'Actualizar Serializacion
       Me.ProjectBAL.SerializeProjects(Projects)
      End If

      MessageBox.Show("Imformación Importada" & Environment.NewLine & "¿Desea ver el resultado de la importacion?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
      Me.Complete = True

    End Select
   Catch ex As Exception
    MessageBox.Show(String.Format("CallBack_ImportData: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try

  End Sub

  ''' <summary>
  ''' Sleeps 10 ms after each import event; the download version fires without pausing.
  ''' </summary>
  Private Sub SetProgressStatusImport(Status As ProcessStatus)
   Me.CallBackImport.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_IMPORT", .Obj = Status})
   System.Threading.Thread.Sleep(10)
  End Sub

  Private Sub SetProgressStatusDownload(Status As ProcessStatus)
   Me.CallBackGetData.FireEvent(New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS_DOWNLOAD", .Obj = Status})
  End Sub

  ''' <summary>
  ''' The status goes into the given column. The message column gets MessageError when present,
  ''' otherwise Message. BeginEdit and EndEdit apply these changes as one edit of the row.
  ''' </summary>
  Private Sub UpdateRow(row As DataRow, ColumnName As String, Status As ProcessStatus, Optional Enable As Boolean = False)
   row.BeginEdit()

   row.Item(ColumnName) = Status.Status
   If Not String.IsNullOrWhiteSpace(Status.MessageError) Then
    row.Item(Me.MessageGridColumn.FieldName) = Status.MessageError
   Else
    row.Item(Me.MessageGridColumn.FieldName) = Status.Message
   End If

   If Enable Then
    row.Item(Me.ImportarGridColumn.FieldName) = DBNull.Value
   End If
   row.EndEdit()
  End Sub

  ''' <summary>
  ''' Called before each list reload. It empties the grid table and every queue and resets the
  ''' Config* flags. The IdInterno counters and dtProducts are left for ClearTables at the next
  ''' download, and the *Imported tables are only emptied because the next download replaces them.
  ''' </summary>
  Private Sub ClearVariables()
   Try
    If Me.ListProjects IsNot Nothing Then Me.ListProjects.Clear()
    If Me.dtAllProjects IsNot Nothing Then Me.dtAllProjects.Rows.Clear()
    If Me.dtProjectsToImport IsNot Nothing Then Me.dtProjectsToImport.Rows.Clear()

    If Me.dtUsuariosToImport IsNot Nothing Then Me.dtUsuariosToImport.Rows.Clear()
    If Me.dtConflictosUsuarios IsNot Nothing Then Me.dtConflictosUsuarios.Rows.Clear()
    If Me.dtUsuariosImported IsNot Nothing Then Me.dtUsuariosImported.Clear()

    If Me.dtGruposToImport IsNot Nothing Then Me.dtGruposToImport.Rows.Clear()
    If Me.dtConflictosGrupos IsNot Nothing Then Me.dtConflictosGrupos.Rows.Clear()
    If Me.dtGruposImported IsNot Nothing Then Me.dtGruposImported.Clear()

    If Me.dtPuestosToImport IsNot Nothing Then Me.dtPuestosToImport.Rows.Clear()
    If Me.dtConflictosPuestos IsNot Nothing Then Me.dtConflictosPuestos.Rows.Clear()
    If Me.dtPuestosImported IsNot Nothing Then Me.dtPuestosImported.Clear()
    If Me.dtRelationGroupsUsers IsNot Nothing AndAlso Me.dtRelationGroupsUsers.Rows.Count > 0 Then
     Me.dtRelationGroupsUsers.Rows.Clear()
    End If

    Me.ConfigProject = True
    Me.ConfigGroup = True
    Me.ConfigPuesto = True
    Me.ConfigRelation = True
    Me.ConfigUser = True

   Catch ex As Exception
    MessageBox.Show(String.Format("ClearVariables: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Sub

  ''' <summary>
  ''' Builds the grid table. Import is Boolean, ImportData and ImportProject are Integer, and every
  ''' other column is untyped, so String. PROJECTID is the primary key, so each Select by PROJECTID
  ''' returns at most one row, and two projects with the same Id make ListToDatatable fail.
  ''' </summary>
  Private Sub EstructureTableProjects()
   dtAllProjects = New DataTable()
   dtAllProjects.Columns.Add("Import", GetType(Boolean))
   dtAllProjects.Columns.Add("CVE_ENC")
   dtAllProjects.Columns.Add("PROJECTNAME")
   dtAllProjects.Columns.Add("PROJECTKEY")
   dtAllProjects.Columns.Add("PROJECTID")
   dtAllProjects.Columns.Add("FHA_ALTA")
   dtAllProjects.Columns.Add("EBOOKDATABASE")
   dtAllProjects.Columns.Add("EBOOKPASSWORD")
   dtAllProjects.Columns.Add("EBOOKSERVER")
   dtAllProjects.Columns.Add("EBOOKUSER")
   dtAllProjects.Columns.Add("CONFIGDATABASE")
   dtAllProjects.Columns.Add("CONFIGPASSWORD")
   dtAllProjects.Columns.Add("CONFIGSERVER")
   dtAllProjects.Columns.Add("CONFIGUSER")
   dtAllProjects.Columns.Add("PASSWORDDATABASE")
   dtAllProjects.Columns.Add("PASSWORDPASSWORD")
   dtAllProjects.Columns.Add("PASSWORDSERVER")
   dtAllProjects.Columns.Add("PASSWORDUSER")
   dtAllProjects.Columns.Add("MINETRADATABASE")
   dtAllProjects.Columns.Add("MINETRAPASSWORD")
   dtAllProjects.Columns.Add("MINETRASERVER")
   dtAllProjects.Columns.Add("MINETRAUSER")
   dtAllProjects.Columns.Add("LICENSEOBJECTID")
   dtAllProjects.Columns.Add("LICENSESERIAL")
   dtAllProjects.Columns.Add("CONSECUTIVO")
   dtAllProjects.Columns.Add("EXE_VERSION")

   dtAllProjects.Columns.Add("ImportData", GetType(Integer))
   dtAllProjects.Columns.Add("ImportProject", GetType(Integer))
   dtAllProjects.Columns.Add("ImportMessage")
   dtAllProjects.Columns.Add("Compartido")

   Dim primaryKeyColumns(0) As DataColumn
   primaryKeyColumns(0) = Me.dtAllProjects.Columns("PROJECTID")
   Me.dtAllProjects.PrimaryKey = primaryKeyColumns
  End Sub

  ''' <summary>
  ''' Appends one row per project to the existing dtAllProjects and returns that same table; it
  ''' builds the table only when it is Nothing. New rows start with Import False, so they are
  ''' editable, and with empty status cells. On a failure it shows a message and returns Nothing.
  ''' </summary>
  Private Function ListToDatatable(listprojects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)) As DataTable
   Try
    If Me.dtAllProjects Is Nothing Then EstructureTableProjects()

    With listprojects
     For Each project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In listprojects
      Dim row As DataRow = dtAllProjects.NewRow()
      row("Import") = False
      row("CVE_ENC") = 0
      row("PROJECTID") = project.Id
      row("PROJECTKEY") = project.ProjectKey
      row("PROJECTNAME") = project.ConfigurationName
      row("FHA_ALTA") = project.CreationDate
      row("EBOOKDATABASE") = project.EbookDatabase
      row("EBOOKPASSWORD") = project.EbookPassword
      row("EBOOKSERVER") = project.EbookServer
      row("EBOOKUSER") = project.EbookUser
      row("CONFIGDATABASE") = project.EstuderDatabase
      row("CONFIGPASSWORD") = project.EstuderPassword
      row("CONFIGSERVER") = project.EstuderServer
      row("CONFIGUSER") = project.EstuderUser
      row("PASSWORDDATABASE") = project.PasswordDatabase
      row("PASSWORDPASSWORD") = project.PasswordPassword
      row("PASSWORDSERVER") = project.PasswordServer
      row("PASSWORDUSER") = project.PasswordUser
      row("MINETRADATABASE") = project.MinetraDatabase
      row("MINETRAPASSWORD") = project.MinetraPassword
      row("MINETRASERVER") = project.MinetraServer
      row("MINETRAUSER") = project.MinetraUser
      row("LICENSEOBJECTID") = project.LicenseObjectId
      row("LICENSESERIAL") = project.LicenseSerial
      row("CONSECUTIVO") = project.Consecutivo
      row("EXE_VERSION") = project.Exe_Version
      row("ImportData") = DBNull.Value
      row("ImportProject") = DBNull.Value
      row("ImportMessage") = String.Empty
      dtAllProjects.Rows.Add(row)
     Next
     End With
    Return dtAllProjects
   Catch ex As Exception
    MessageBox.Show(String.Format("ListToDataTable: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Function

#Region "DataTables"
  ''' <summary>
  ''' Product schema shared by TableProducts and the import stage. PROJECTID is a String column
  ''' holding the project id, Imported is an Integer status starting at 0, and ID receives the id
  ''' returned by SaveByName.
  ''' </summary>
  Private Sub EstructureTableProducts()
   dtProducts = New DataTable()
   dtProducts.Columns.Add("ID", GetType(Integer))
   dtProducts.Columns.Add("Imported", GetType(Integer))
   dtProducts.Columns.Add("PROJECTID", GetType(String))
   dtProducts.Columns.Add("PROJECTNAME", GetType(String))
   dtProducts.Columns.Add("NUM_DOC", GetType(Integer))
   dtProducts.Columns.Add("Name", GetType(String))
   dtProducts.Columns.Add("Version", GetType(String))
   dtProducts.Columns.Add("Description", GetType(String))
   dtProducts.Columns.Add("URL", GetType(String))
   dtProducts.Columns.Add("ExeFile", GetType(String))
   dtProducts.Columns.Add("Icon", GetType(String))
   dtProducts.Columns.Add("ExpirationDate", GetType(String))
   dtProducts.Columns.Add("InstallationDate", GetType(String))
   dtProducts.Columns.Add("ProductLicense", GetType(String))
  End Sub

#End Region

  ''' <summary>
  ''' Keeps only satellites whose ProgramCode equals the Name of a product in AllProducts, taking
  ''' the first match; other satellites are skipped. An empty satellite version is stored as
  ''' 1.0.0.0. Found is declared Object, so its members are bound at run time. An exception shows a
  ''' message and stops adding the project's remaining satellites.
  ''' </summary>
  Private Sub TableProducts(Products As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo), ProjectId As Integer, ProjectName As String)
   Try

    If Me.dtProducts Is Nothing Then EstructureTableProducts()
    For Each satellite In Products
     Dim row As DataRow = Me.dtProducts.NewRow
     Dim Found As Object = AllProducts.Where(Function(product) product.Name = satellite.ProgramCode).FirstOrDefault
     If Found IsNot Nothing Then
      row("Imported") = 0
      row("PROJECTID") = ProjectId
      row("PROJECTNAME") = ProjectName
      row("Name") = Found.Name
      row("Version") =
       If(String.IsNullOrEmpty(satellite.Version),
         "1.0.0.0",
         satellite.Version)
      row("Description") = Found.Description
      row("URL") = Found.URL
      row("ExeFile") = Found.ExeFile
      row("Icon") = Found.Icon
      row("ExpirationDate") = satellite.ExpirationDate
      row("ProductLicense") = satellite.SerialKey
      row("InstallationDate") = satellite.CreationDate
      dtProducts.Rows.Add(row)
     End If
    Next

   Catch ex As Exception
    MessageBox.Show(String.Format("TableProducts: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
   End Try
  End Sub
 End Class

End Namespace
