' This user control lists satellite programs in a DevExpress layout view and lets the user install
' or verify them, register their serial keys, open their product page and uninstall them. On first
' load it checks the system database connection, then marks installed rows and fills in serial
' keys from the local satellite records. The click handlers share the bEnableEvents flag to block
' re-entrant handling. Each one clears the status message and restores the cursor in its Finally
' block. GetSearchSatelite, GetActualAssemblies and GetActualSerialKeys reload the shared CONFIG
' from the project's connection strings before reading. GetActualAssemblies only works once
' GetSearchSatelite or an uninstall has set the grid's data source.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.Data
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Diagnostics
Imports DevExpress.XtraEditors
Imports MinetraPresentation.Forms
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Controls
Partial Public Class InstallSatellitesXtraUserControl

#Region "Variables Locales"
    ''' <summary>
    ''' Makes the Load work run only on the first Load event; it is cleared before anything else so
    ''' a later Load does nothing.
    ''' </summary>
    Private bStart As Boolean = True
    ''' <summary>
    ''' Re-entrancy guard: each handler clears it on entry and sets it back in Finally. An Exit Sub
    ''' inside the Try still passes through Finally, so the flag is always restored.
    ''' </summary>
    Private bEnableEvents As Boolean = True
    Private m_Project As CLS_ProjectInfo
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' When Nothing, the verify and register handlers only show a message. The refresh methods then
    ''' skip reloading CONFIG and read whatever CONFIG already holds.
    ''' </summary>
    Public Property Project As CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            m_Project = value
        End Set
    End Property


    ''' <summary>
    ''' Passed on to the install and registration dialogs; the verify handler creates and activates
    ''' one itself if it is still Nothing when a serial key must be registered.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy

#End Region

#Region "Eventos"

    Private Sub InstallSatellitesXtraUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both guards are consumed here, so a click arriving during the initial load is ignored.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' If the connection string is empty or the connection check fails, the grid is
                    ' left as is, with no message.
                    If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                        If SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then

                            ' Both refreshes match grid rows to local satellite records by
                            ' assembly name. This one sets installed flags and expiration text,
                            ' and the next one fills in the serial key column.
                            GetActualAssemblies()

                            GetActualSerialKeys()

                        End If
                    End If
                Catch ex As Exception
                    ' Load failures go both to the Windows Application event log under the ChkNet
                    ' source and to a message box.
                    Dim sMessage As String = String.Format("InstallSatellitesXtraUserControl_Load: {0}", ex.Message)
                    CLS_EventLog.WriteToEventLog(sMessage, _
                                                 "ChkNet", _
                                                 EventLogEntryType.Error, _
                                                 "Application")
                    MessageBox.Show(sMessage)
                Finally
                    'Mostramos el cursor del usuario
                    SetProgramMessage()
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Install-then-verify flow for the focused row. An uninstalled row first goes through the
    ''' install dialog to obtain an optional serial key. InstallAssembly then runs in a retry loop
    ''' behind a progress form. On success, any serial key is registered remotely and locally, and
    ''' the serial keys are refreshed.
    ''' </summary>
    Private Sub VerifyRepositoryItemHyperLinkEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerifyRepositoryItemHyperLinkEdit.Click
        If bEnableEvents Then
            bEnableEvents = False
            Dim xFrmProgress As xFrmProgress = Nothing
            Try
                'Validamos que el formulario ya esté seteado con su proyecto
                If Project IsNot Nothing Then
                    'Si no existe el registro lo instalamos primero
                    'verificamos si está instalado el programa predefinido
                    If SatellitesLayoutView.GetFocusedRow Is Nothing Then
                        ' With no focused row there is nothing to install; Finally still resets
                        ' the guard and cursor.
                        Exit Sub
                    End If
                    Dim sSerialKey As String = String.Empty
                    'Verificamos si el registro no está instalado
                    'lo primero es instalarlo
                    If Not SatellitesLayoutView.GetFocusedRowCellValue(IsInstalledLayoutViewColumn) Then
                        ' The dialog gets the program code and product URL of the focused row. Its
                        ' result decides whether installation proceeds and whether a serial key
                        ' goes with it.
                        Dim xForm As New xCNC250010
                        xForm.LicenseServiceProxy = LicenseServiceProxy
                        xForm.Text = String.Format("Instalación de {0}", SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn))
                        Using xForm
                            xForm.InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
                            xForm.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = CType(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), String)
                            xForm.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn).ToString()
                            ' Cancel aborts before any install. OK with a key the validation
                            ' control reports as invalid still installs, but with an empty
                            ' sSerialKey, so no key is registered.
                            If xForm.ShowDialog(Me.FindForm()) = Windows.Forms.DialogResult.OK Then
                                If xForm.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                                    sSerialKey = xForm.SerialKey
                                End If
                            Else
                                'El cliente canceló la operación
                                Exit Sub
                            End If
                        End Using
                    End If

                    'ahora verificamos la instalación del paquete
                    SetProgramMessage(String.Format("Ejecutando la verificacion de tablas de {0}...", SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)))
                    ' A one-row progress table is handed both to the progress form and to
                    ' InstallAssembly, so both work on the same DataTable instance.
                    Dim dtProgress As New GeneralTables.ProgressTableDataTable
                    dtProgress.Rows.Add(dtProgress.NewProgressTableRow)
                    xFrmProgress = New xFrmProgress(dtProgress)
                    xFrmProgress.Show(Me)
                    ' Lets the progress form paint before the blocking install call takes over the
                    ' UI thread.
                    Application.DoEvents()
                    Dim bIsInstalled As Boolean
                    Dim sError As String = String.Empty
                    ' Each pass calls InstallAssembly again. The loop repeats only while the
                    ' result is not True and the user answers Yes. The question shows sError, the
                    ' last exception message, which stays empty if InstallAssembly simply returned
                    ' False.
                    Do
                        Try
                            bIsInstalled = LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_AppExtAssemblyInfo.InstallAssembly(Project, SatellitesLayoutView.GetFocusedRowCellValue(ClassFullNameLayoutViewColumn), dtProgress)
                            ' The result is written back to the focused row at once, and the
                            ' verify cell text is cleared whatever the outcome.
                            SatellitesLayoutView.SetFocusedRowCellValue(IsInstalledLayoutViewColumn, bIsInstalled)
                            SatellitesLayoutView.SetFocusedRowCellValue(VerifyLayoutViewColumn, String.Empty)
                            If bIsInstalled Then

                                'Registramos el serial key si está seteado
                                If Not String.IsNullOrEmpty(sSerialKey) Then
                                    ' The proxy is created and activated lazily, only when a key
                                    ' actually has to be registered.
                                    If LicenseServiceProxy Is Nothing Then
                                        LicenseServiceProxy = New CLS_LicenseServiceProxy()
                                        LicenseServiceProxy.LicenseServiceActive()
                                    End If

                                    ' The key is registered with the license service first. The
                                    ' local database copy is written only if that call returns
                                    ' without throwing.
                                    LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), sSerialKey)
                                    'Guardamos el serial key del satelite en la base de datos local
                                    Dim CLS_SatelliteBAL As New CLS_SatelliteBAL()
                                    CLS_SatelliteBAL.RegisterSatelliteSerialKey(SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), sSerialKey)
                                End If

                                'indicamos al usuario que la instalación terminó bien
                                GetActualSerialKeys()
                                ' Putting text in the register link re-enables that link, because
                                ' the register handler ignores clicks on an empty link.
                                SatellitesLayoutView.SetFocusedRowCellValue(RegisterSerialKeyLayoutViewColumn, "Registrar Serial Key")
                                MessageBox.Show(String.Format("[{0}] instalado correctamente.", SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Catch ex As Exception
                            sError = ex.Message
                        End Try
                    Loop While Not bIsInstalled AndAlso _
                                MessageBox.Show(String.Format("El proceso de verificación de [{0}] no terminó correctamente. ¿Desea volver a intentar?{1}{1}{2}", SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn), vbNewLine, sError), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                    ' Close covers the normal path; the Dispose in Finally also covers early exits
                    ' and exceptions that skip this line.
                    xFrmProgress.Close()
                Else
                    ' Reached when the control is used before a project has been assigned.
                    MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                If xFrmProgress IsNot Nothing Then
                    xFrmProgress.Dispose()
                End If
                'Mostramos el cursor del usuario
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the focused row's product URL through the shell's default handler. An empty URL or a
    ''' missing focused row does nothing.
    ''' </summary>
    Private Sub MoreInfoUrlRepositoryItemHyperLinkEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoreInfoUrlRepositoryItemHyperLinkEdit.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If SatellitesLayoutView.GetFocusedRow IsNot Nothing Then
                    If Not String.IsNullOrEmpty(SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)) Then
                        SetProgramMessage("Abriendo pagina web...")
                        Process.Start(SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn))
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                'Mostramos el cursor del usuario
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the serial key registration dialog for the focused row. On OK it refreshes serial keys
    ''' and empties the link text, so the link stops responding until an install sets it again.
    ''' </summary>
    Private Sub RegisterSerialKeyRepositoryItemHyperLinkEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RegisterSerialKeyRepositoryItemHyperLinkEdit.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' A link with no text is treated as disabled and the click is ignored. If the
                ' sender is not a HyperLinkEdit, this check is skipped.
                Dim sender2 As HyperLinkEdit = TryCast(sender, HyperLinkEdit)

                If sender2 IsNot Nothing Then
                    If String.IsNullOrEmpty(sender2.EditValue) Then
                        Exit Sub
                    End If
                End If

                'Validamos que el formulario ya esté seteado con su proyecto
                If Project IsNot Nothing Then
                    If SatellitesLayoutView.GetFocusedRow IsNot Nothing Then

                        Dim sSerialKey As String = SatellitesLayoutView.GetFocusedRowCellValue(SerialKeyLayoutViewColumn).ToString().Trim()

                        SetProgramMessage(String.Format("Ejecutando el registro de serial key de {0}...", SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)))
                        ' The dialog receives the project id, program code, license proxy and
                        ' product URL. Only an OK result triggers the refresh.
                        Using xForm As New xCNC240010
                            xForm.ProjectId = Project.Id
                            xForm.ProgramCode = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)
                            xForm.LicenseServiceProxy = LicenseServiceProxy
                            xForm.ProductUrl = SatellitesLayoutView.GetFocusedRowCellValue(MoreInfoUrlLayoutViewColumn)
                            If xForm.ShowDialog(Me.FindForm()) = Windows.Forms.DialogResult.OK Then
                                GetActualSerialKeys()
                                SatellitesLayoutView.SetFocusedRowCellValue(RegisterSerialKeyLayoutViewColumn, String.Empty)
                                MessageBox.Show("Serial Key registrado correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End Using
                    End If
                Else
                    MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                'Mostramos el cursor del usuario
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uninstalls the focused row's assembly for the current project, after confirmation. Unlike
    ''' the verify and register handlers, it does not check Project for Nothing first.
    ''' </summary>
    Private Sub UninstallRepositoryItemHyperLinkEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UninstallRepositoryItemHyperLinkEdit.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim sender2 As HyperLinkEdit = TryCast(sender, HyperLinkEdit)
                If sender2 IsNot Nothing Then
                    ' An empty uninstall link means the action is unavailable for this row, so the
                    ' click is ignored.
                    If String.IsNullOrEmpty(sender2.EditValue) Then
                        Exit Sub
                    End If
                End If

                Dim sSatelliteCode As String = SatellitesLayoutView.GetFocusedRowCellValue(AssemblyNameLayoutViewColumn)

                SetProgramMessage("Revisamos que el programa ya esté instalado...")
                Dim CLS_SatelliteBAL As New CLS_SatelliteBAL()
                ' Uninstall is offered only when a local satellite record exists for the code.
                ' Otherwise the handler ends silently without asking.
                Dim satelliteInfo As CLS_SatelliteInfo = CLS_SatelliteBAL.GetSatellite(sSatelliteCode)

                If satelliteInfo IsNot Nothing AndAlso MessageBox.Show(String.Format("¿Confirma que desea desinstalar {0}?", sSatelliteCode), "Pregunta", _
                                                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SetProgramMessage(String.Format("Desinstalando {0}...", sSatelliteCode))

                    ' On success the grid gets a fresh list from GetAssemblies. The installed
                    ' flags and serial keys are then written again onto the new rows, since they
                    ' were set as cell values on the previous source.
                    If LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_AppExtAssemblyInfo.UninstallAssembly(Project, SatellitesLayoutView.GetFocusedRowCellValue(ClassFullNameLayoutViewColumn)) Then
                        'Refrescamos la lista de satelites
                        SatellitesGridControl.DataSource = LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_AppExtAssemblyInfo.GetAssemblies()

                        'Volvemos a obtener los assemblies ya instalados y sus seriales
                        GetActualAssemblies()
                        GetActualSerialKeys()

                        MessageBox.Show("Programa predefinido desinstalado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                'Mostramos el cursor del usuario
                SetProgramMessage()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Forwards the text to the host form's status area when the host is an eBookGeneralRibbonForm,
    ''' and does nothing under any other host. Calling it with no argument passes an empty string.
    ''' </summary>
    Private Sub SetProgramMessage(Optional ByVal Message As String = "")
        Dim BaseForm As eBookGeneralRibbonForm = TryCast(Me.FindForm, eBookGeneralRibbonForm)
        If BaseForm IsNot Nothing Then
            BaseForm.SetProgramMessage(Message)
        End If
    End Sub

    ''' <summary>
    ''' Reloads CONFIG for the current project. The grid is filled only once, while its data source
    ''' is still Nothing, and only when UpdateTableProducts reports success.
    ''' </summary>
    Public Sub GetSearchSatelite()
        'carga los datos de la configuracion un formulario
        Dim oProjectBAL As New CLS_Project
        If Project IsNot Nothing Then
            CONFIG = oProjectBAL.GetConnectionStringsObject(Project)
        End If

        If SatellitesGridControl.DataSource Is Nothing Then
            If Project IsNot Nothing Then
                If CLS_ProductsProcess.UpdateTableProducts(Project) Then
                    SatellitesGridControl.DataSource = CLS_ProductsProcess.getProductos()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks rows as installed from the local satellite records. It requires a grid data source and
    ''' a project, and shows its own error message instead of rethrowing, so callers never see its
    ''' failures.
    ''' </summary>
    Public Sub GetActualAssemblies()
        Try
            'Obtenemos los assemblies instalados actualmente en la base de datos
            Dim CLS_Project As New CLS_Project()
            If Project IsNot Nothing Then
                CONFIG = CLS_Project.GetConnectionStringsObject(Project)
            End If
            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                    If SatellitesGridControl.DataSource IsNot Nothing Then
                        If Project IsNot Nothing Then
                            Dim CLS_SatelliteBAL As New CLS_SatelliteBAL()
                            Dim satelliteList As List(Of CLS_SatelliteInfo) = CLS_SatelliteBAL.GetSatellites()
                            If satelliteList IsNot Nothing AndAlso satelliteList.Count > 0 Then
                                For Each satelliteInfo As CLS_SatelliteInfo In satelliteList
                                    If satelliteInfo IsNot Nothing Then
                                        For foundControlKeyRowCounter As Integer = 0 To SatellitesLayoutView.RowCount - 1
                                            ' The comparison ignores case, and both sides are
                                            ' trimmed. For example, a record code " abc " becomes
                                            ' "ABC" and matches a row named "Abc".
                                            If String.Compare(SatellitesLayoutView.GetDataRow(foundControlKeyRowCounter)(AssemblyNameLayoutViewColumn.FieldName).ToString().Trim(), satelliteInfo.ProgramCode.Trim().ToUpper(), True) = 0 Then
                                                SatellitesLayoutView.SetRowCellValue(foundControlKeyRowCounter, IsInstalledLayoutViewColumn, True)

                                                ' The expiration text is shown only for records
                                                ' without a serial key. Either way the search stops
                                                ' at the first matching row, so duplicate names
                                                ' beyond the first stay untouched.
                                                If String.IsNullOrEmpty(satelliteInfo.SerialKey) Then
                                                    SatellitesLayoutView.SetRowCellValue(foundControlKeyRowCounter, ExpirationDateLayoutViewColumn, String.Format("Expira: {0}", satelliteInfo.ExpirationDate.ToShortDateString()))
                                                Else
                                                    Exit For
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetActualAssemblies: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Writes each local satellite record's serial key into the first row with a matching assembly
    ''' name, showing "VERSION DEMO" when the key is empty. It has no Try block, so exceptions reach
    ''' the caller's handler, and with zero rows nothing is written.
    ''' </summary>
    Public Sub GetActualSerialKeys()
        Dim CLS_Project As New CLS_Project()
        If Project IsNot Nothing Then
            CONFIG = CLS_Project.GetConnectionStringsObject(Project)
        End If
        If CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                Dim CLS_SatelliteBAL As New CLS_SatelliteBAL()
                Dim satelliteList As List(Of CLS_SatelliteInfo) = CLS_SatelliteBAL.GetSatellites()
                If satelliteList IsNot Nothing AndAlso satelliteList.Count > 0 Then
                    For Each satelliteInfo As CLS_SatelliteInfo In satelliteList
                        For foundControlKeyRowCounter As Integer = 0 To SatellitesLayoutView.RowCount - 1
                            Dim sSerialKey As String = satelliteInfo.SerialKey
                            If String.IsNullOrEmpty(sSerialKey) Then
                                sSerialKey = "VERSION DEMO"
                            End If
                            ' Case-insensitive match on trimmed names, the same rule
                            ' GetActualAssemblies uses.
                            If String.Compare(SatellitesLayoutView.GetDataRow(foundControlKeyRowCounter)(AssemblyNameLayoutViewColumn.FieldName).ToString().Trim(), satelliteInfo.ProgramCode.Trim(), True) = 0 Then
                                SatellitesLayoutView.SetRowCellValue(foundControlKeyRowCounter, SerialKeyLayoutViewColumn, sSerialKey)
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If
        End If
    End Sub

#End Region
End Class
End Namespace
