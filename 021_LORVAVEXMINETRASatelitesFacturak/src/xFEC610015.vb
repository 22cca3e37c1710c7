' Windows form that loads CFD XML invoice files into a session table, validates them, imports
' them, mails the results to suppliers and an administrator, and saves the session. InitData
' builds a CLS_ImportCFDBAL for the chosen direction and status and shares its ImportCFDXMLTable
' as dtCFDIn, which is also the grid's data source. Rows added by the file and directory buttons,
' validation results and import results therefore all land in one table. Each toolbar handler runs
' only while bEnableEvents is True, clears it for the duration and restores it in Finally, so
' nested clicks are ignored. The usual order is load files, Validate, Import, send responses, then
' SaveAndFinish, and with AutoProcess the Load handler can run that whole chain while most message
' boxes are suppressed.
Imports LORVAVEX.MINETRA.CoreFoundation.General
Imports System.ServiceModel
Imports System.Xml
Imports System.Web.Services
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Department.CFDLib
Imports LORVAVEX.MINETRA.WinForms.General
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.General.Enumerations
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Public Class xFEC610015

    ''' <summary>
    ''' Check-mark column on the validation grid. It is created in Load after InitData and read by
    ''' the delete handler, which clears it after every delete attempt.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Rebuilt by every InitData call for the selected direction, processed directory and status;
    ''' its ImportCFDXMLTable is the session table shared with the grid.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once in Load and used here only to mail results to suppliers, so it survives Filtrar
    ''' reloads.
    ''' </summary>
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' Same table object as ImportCFDBAL.ImportCFDXMLTable and the grid's data source, so rows
    ''' added here are seen by the BAL without any copy.
    ''' </summary>
    Private dtCFDIn As DataTable
    ''' <summary>
    ''' Set only after SaveAndFinishSesion returns, and cleared by EnableValidationButtons when the
    ''' grid empties. FormClosing reads it to decide whether to save first.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean

    ''' <summary>
    ''' When True, Validate copies each valid XML into an FTP\&lt;emitter RFC&gt; folder beside the
    ''' source file, and copies its PDF too when one was required and found.
    ''' </summary>
    Public ActivarFTP As Boolean = False

    ''' <summary>
    ''' Force mode is set by the force handlers for one run and reset in their Finally. While it is
    ''' set, Import counts every row and lets every row past the validity gate.
    ''' </summary>
    Private Forzar As Boolean = False

#Region "Propiedades"

    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    ''' <summary>
    ''' Must be set before the form loads, because Load calls InitData, which uses it to select the
    ''' direction combo and build the BAL. Import also branches on it for the Zalrevik calls.
    ''' </summary>
    Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal Value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = Value
        End Set
    End Property

    Private m_CFDImportStatus As eImportStatusCFD
    Public Property CFDImportStatus() As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(ByVal Value As eImportStatusCFD)
            m_CFDImportStatus = Value
        End Set
    End Property

    Private m_AutoProcess As Boolean = False
    ''' <summary>
    ''' When True, prompts and most confirmation messages are skipped, unsaved work is saved on
    ''' close without asking, and Load may start the full process.
    ''' </summary>
    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(ByVal Value As Boolean)
            m_AutoProcess = Value
        End Set
    End Property

    Private m_Path As String = ""
    ''' <summary>
    ''' Input directory override; when it is empty, InitData loads files from the configured
    ''' ImportInputDirectory instead.
    ''' </summary>
    Public Property Path() As String
        Get
            Return m_Path
        End Get
        Set(ByVal Value As String)
            m_Path = Value
        End Set
    End Property

    Private m_Sucursal As Integer = 1
    Public Property Sucursal() As Integer
        Get
            Return m_Sucursal
        End Get
        Set(ByVal Value As Integer)
            m_Sucursal = Value
        End Set
    End Property
#End Region

#Region "Memoria de eventos"

    ''' <summary>
    ''' Acts only when the session is unsaved and the grid has rows. GetChanges returns Nothing when
    ''' nothing changed since the last AcceptChanges, and that branch saves without asking.
    ''' Answering No cancels the close. Saving goes through PerformClick, so it is silently skipped
    ''' while another handler holds bEnableEvents.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If SessionHasBeenSaved = False AndAlso XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then


            Dim dtCanges As DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges

            If dtCanges IsNot Nothing AndAlso dtCanges.Rows.Count > 0 Then

                If Not m_AutoProcess Then
                    If MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), _
                        "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                    Else
                        SaveAndFinishBarLargeButtonItem.PerformClick()
                    End If
                Else
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If
            Else
                'No hay filas con cambios
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If


        End If

    End Sub

    ''' <summary>
    ''' bStart makes this body run once. Status names are added in enum declaration order, and
    ''' InitData casts combo index i straight to status value i, which matches only while the enum's
    ''' values run 0, 1, 2 in that order. Index 0 is loaded first, and the check-mark selection is
    ''' attached after InitData has set the grid's source.
    ''' </summary>
    Private Sub xFEC610014_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                FormNameBarStaticItem.Caption = Me.Name

                Try
                    ImportCFD = New CLS_ImportCFD
                    ' Stored in the module-level global. SendReportToAdministrator reads its
                    ' EmailForResults, StartProcess reads CloseWhenFinish, and the auto-start
                    ' check below reads AutoStart.
                    MOD_General.gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()

                    Dim getNames() As String = [Enum].GetNames(GetType(eImportStatusCFD))
                    For Each s As String In getNames
                        ComboBoxEditStatus.Properties.Items.Add(s)
                    Next
                    ComboBoxEditStatus.SelectedIndex = 0

                    InitData(ComboBoxEditStatus.SelectedIndex)
                    TempGridCheckMarksSelection = New GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)

                    ' In automatic mode the whole chain starts straight from Load through the
                    ' Start button when AutoStart is on. Without the interface configuration the
                    ' form writes an Application event log entry and closes.
                    If m_AutoProcess Then
                        If MOD_General.gInterfaseBetaConfig IsNot Nothing Then
                            If MOD_General.gInterfaseBetaConfig.AutoStart Then
                                StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("[Valida.NET: No se ha configurado [Interfaz Recepcion].]", "Minetra", EventLogEntryType.Error, "Application")
                            Me.Close()
                        End If

                    End If

                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610012.Load: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each chosen XML to the session table with its full path, its short name when that
    ''' column exists, and its file text. Unlike LoadFilesFromDirectory there is no check against
    ''' paths already in the table, so picking the same file twice gives two rows. Empty or missing
    ''' paths are skipped.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Cargando archivo a validar...")
                Dim s() As String = CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
                For Each Str As String In s
                    If Not String.IsNullOrEmpty(Str) Then
                        Dim fi As New System.IO.FileInfo(Str)
                        If fi.Exists Then
                            Dim dr As DataRow = dtCFDIn.NewRow
                            dr("CFDFileName") = Str
                            If dtCFDIn.Columns.Contains("FileName") Then
                                dr("FileName") = fi.Name
                            End If
                            dr("CFDXMLString") = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(Str, Nothing)
                            dtCFDIn.Rows.Add(dr)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format("SelectFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' An empty path from the folder picker loads nothing. Otherwise LoadFilesFromDirectory adds
    ''' the folder's new XML files, and the prefixed exception it rethrows ends up in the message
    ''' box here.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Dim Directory As String = CLS_Directory.SelectPath()
                Me.SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(Directory) Then LoadFilesFromDirectory(Directory)
            Catch ex As Exception
                MessageBox.Show(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Full run on the BAL's table: validate, import through ImportCFDBAL.ImportCFDs rather than
    ''' this form's Import, mail suppliers and the administrator, then save. Nothing runs when the
    ''' table is missing or empty, but CloseWhenFinish still closes the form.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then

                    'Proceso de validacion
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()

                    'Proceso de importación
                    Me.SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs()

                    'Proceso de respuesta a proveedores
                    Me.SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers(False)

                    'Proceso de respuesta al administrador
                    Me.SetProgramMessage(String.Format("Enviando resultados al Administrador..."))
                    SendReportToAdministrator(False)

                    ' The SaveAndFinish handler returns at once while bEnableEvents is False. The
                    ' flag is therefore raised just for the PerformClick and lowered again, so
                    ' that this handler's Finally restores it as usual.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False

                End If
                ' After a successful save SessionHasBeenSaved is True, so closing here does not
                ' make FormClosing save again.
                If MOD_General.gInterfaseBetaConfig IsNot Nothing AndAlso MOD_General.gInterfaseBetaConfig.CloseWhenFinish Then
                    Me.Close()
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Interactive run over dtCFDIn: validate, import row by row through Import, then both mail
    ''' steps with InteractiveMode False, so no sent-count message appears; the session is not
    ''' saved. The mail methods catch their own errors, so a mail failure does not stop the next
    ''' step.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    'Proceso de validacion
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()

                    'Proceso de importación
                    Me.SetProgramMessage("Intentando la importación de facturas...")
                    Import()

                    'Proceso de respuesta a proveedores
                    Me.SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers(False)

                    'Proceso de respuesta al administrador
                    Me.SetProgramMessage(String.Format("Enviando resultados al Administrador..."))
                    SendReportToAdministrator(False)

                    ' Recomputes toolbar state now that IsValid and Imported hold values.
                    EnableValidationButtons()
                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los archivos a validar.")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ValForBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                XtraProgressControl1.Visible = False
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Validates and force-imports every row, then saves. Validate does not read Forzar; Import
    ''' does, counting all rows and letting rows that failed validation through.
    ''' </summary>
    Private Sub ValForBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValForBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    ' Set before Validate so that it is in effect for Import. The Finally clears
                    ' it even when an exception escapes.
                    Forzar = True

                    'Proceso de validacion
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()

                    'Proceso de importación
                    Me.SetProgramMessage("Intentando la importación de facturas...")
                    Import()

                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False

                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los archivos a validar.")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ValForBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                Forzar = False
                XtraProgressControl1.Visible = False
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Imports without validating first. Forzar is not set here, so Import's gate depends on
    ''' IsValidForImport alone.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    'Proceso de importación
                    Me.SetProgramMessage("Importando documentos...")
                    Import()
                    '------------------------
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                    If Not m_AutoProcess Then MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los arcivos a validar")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Import closes the wait form itself before it rethrows; this only makes sure it
                ' is not left open.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counts rows with IsValid False in the grid's underlying table only to decide whether to
    ''' start. Import then walks every visible grid row in force mode, not just the invalid ones.
    ''' The "nothing to import" message is shown even in AutoProcess mode.
    ''' </summary>
    Private Sub ForzarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ForzarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then

                    Dim dvValidateFiles As DataView = XtraImportCFDGrid1.ValidateFilesGridView.DataSource
                    Dim dtr() As DataRow = dvValidateFiles.Table.Select("IsValid = False")

                    If dtr.Length > 0 Then
                        RelocateProgressControl()
                        XtraProgressControl1.Visible = True

                        'Proceso de importación
                        Me.SetProgramMessage("Forzando Importacion de documentos con error...")
                        Forzar = True
                        Import()
                        '------------------------
                        XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                        If Not m_AutoProcess Then MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("No hay archivos con error a importar.")
                    End If

                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los arcivos a validar")
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Forzar = False
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Resend path: reloads supplier mail addresses and stores the result messages through
    ''' ImportCFDBAL.Update before mailing, and reports sent counts for suppliers only. If InitData
    ''' never built ImportCFDBAL, the first call throws and the message box shows the error.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                'Carga las direcciones de correo de los proveedores que se van a actualizar
                ImportCFDBAL.LoadSupplierInfo()

                'Actualiza los mensajes de resultado de importación
                ImportCFDBAL.Update()

                'Proceso de respuesta a proveedores
                SendResponseToSuppliers(True)

                'Proceso de respuesta al administrador
                SendReportToAdministrator(False)

            Catch ex As Exception
                MessageBox.Show(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Ends every active import session through the BAL. SessionHasBeenSaved is set only when that
    ''' call returns, so after a failed save FormClosing still asks. DoEvents lets the refreshed
    ''' grid repaint before a caller continues.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                Me.SetProgramMessage("Guardando y terminando esta sesion...")
                'Finaliza todas las sesiones de importación que se encuentren activas
                ImportCFDBAL.SaveAndFinishSesion()
                SessionHasBeenSaved = True

                If Not m_AutoProcess Then MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()

            Catch ex As Exception
                MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes only while the status combo's text equals the Pendientes name. That text can differ
    ''' from the status last loaded if the combo was changed without pressing Filtrar.
    ''' DeleteInvalidSelection works from the checked rows and returns how many it removed; zero
    ''' shows the hint to save first. The check marks are cleared in Finally in every case.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Eliminando registros...")
                Dim CLS_InvalidCFD As New CLS_ImportCFD

                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then

                    If ComboBoxEditStatus.EditValue = eImportStatusCFD.Pendientes.ToString Then
                        'Borra los que están seleccionados diferentes a Importados
                        If CLS_InvalidCFD.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then

                            If Not m_AutoProcess Then MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            If Not m_AutoProcess Then MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                End If
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The print preview shows the grid's current rows and columns as the validation report.
    ''' </summary>
    Private Sub ReportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                'Llena el reporte de validaciones
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()

            Catch ex As Exception
                MessageBox.Show(String.Format("ReportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' InitData overwrites this text with the configured ImportedDirectory before building the BAL.
    ''' A path picked here is therefore used only by Validate's web-service calls, until the next
    ''' reload.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ProcessedPathButtonEdit.Text = CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recomputes toolbar state whenever the grid control's data source changes.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(sender As Object, e As System.EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Keeps the progress control centred after a resize.
    ''' </summary>
    Private Sub xFEC610014_ResizeEnd(sender As Object, e As System.EventArgs) Handles MyBase.ResizeEnd
        RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Reloads with the chosen status index, which rebuilds the BAL and swaps in a new session
    ''' table, so the grid no longer shows the previous table's rows. This handler has no
    ''' bEnableEvents guard, and InitData leaves the flag True. Eliminar stays disabled for index 0.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(sender As Object, e As EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(ComboBoxEditStatus.SelectedIndex)
        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers it does not show the wait cursor, but it still resets it.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try

                XtraImportCFDGrid1.PrintRowValidation()

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region

#Region "Funciones y métodos"

    ''' <summary>
    ''' Each of the six buttons is first enabled exactly when the grid has at least one data row.
    ''' Import and SendResponse are then narrowed using the BAL's table. DataTable.Select
    ''' comparisons against null are false, so rows whose IsValid or Imported is still null do not
    ''' count. Example: three rows with null IsValid leave Import disabled until validation fills
    ''' the column. SendResponse also requires FacturasRecibidas.
    ''' </summary>
    Private Sub EnableValidationButtons()
        ValidateBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ImportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SendResponseBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ReportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SaveAndFinishBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ValForBarButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)

        ' During InitData this reads the BAL from before the reload, or is skipped when none
        ' exists yet.
        If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing Then

            'Se habilita la importacion si hay al menos un registro para importar Ó reimportar
            Dim dtRowsForImport() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = (dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0)

            'Se habilita el reporte de respuesta al proveedor si hay al menos 1 registro importado ó no importado
            'Solo Si es Recibidos
            Dim dtRowsOther() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            SendResponseBarLargeButtonItem.Enabled = (CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas AndAlso dtRowsOther IsNot Nothing AndAlso dtRowsOther.Length > 0)

        End If

        ' An empty grid resets the saved flag, so FormClosing protects the next batch again.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            SessionHasBeenSaved = False
        End If

    End Sub


    ''' <summary>
    ''' Sends when at least one row has Imported set to 0 or 1. Otherwise an interactive user is
    ''' asked, while AutoProcess skips sending. The form-level ImportCFD mails from the whole table
    ''' and returns the count sent, which is reported only in InteractiveMode. Errors never
    ''' propagate: they go to a message box, or to the Application event log in AutoProcess, so
    ''' callers carry on with the next step.
    ''' </summary>
    Private Sub SendResponseToSuppliers(ByVal InteractiveMode As Boolean)
        Try

            'Envia la respuesta a proveedores
            Me.SetProgramMessage("Enviando respuesta a proveedores...")

            Dim dtRowsForImport() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SendRespose As Boolean = False
            If dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0 Then
                SendRespose = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SendRespose = True
                End If
            End If

            If (dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0) OrElse SendRespose Then

                Dim SentOK As Integer = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)

                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                If InteractiveMode Then
                    If SentOK > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", SentOK), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If

            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show(String.Format("SendResponseToSuppliers: {0}", ex.Message))
            Else
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Same gate and error handling as SendResponseToSuppliers, but the BAL sends one result report
    ''' to EmailForResults from the interface configuration. If that configuration was never loaded,
    ''' the resulting exception is shown or logged rather than thrown.
    ''' </summary>
    Private Sub SendReportToAdministrator(ByVal InteractiveMode As Boolean)
        Try

            'Envia la respuesta al administrador
            Me.SetProgramMessage("Enviando respuesta a Administrador...")

            Dim dtRowsForImport() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SendRespose As Boolean = False
            If dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0 Then
                SendRespose = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SendRespose = True
                End If
            End If

            If (dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0) OrElse SendRespose Then
                Dim SentOK As Integer

                SentOK = ImportCFDBAL.SendResultsToAdmin(MOD_General.gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                If InteractiveMode Then
                    If SentOK > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", SentOK), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If

            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
            Else
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the control's top-left corner 30 pixels up and left of the form's centre; an 800x600
    ''' form gives (370, 270). Width / 2 is a Double and CType rounds to even, so a width of 801
    ''' gives 400.5 - 30 = 370.5, rounded to 370. A form 60 pixels or smaller in either dimension
    ''' keeps the old location.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If Width > 60 AndAlso Height > 60 Then
            Dim XtraProgressControlLocation As Point = New Point(CType(Me.Width / 2 - 30, Integer), CType(Me.Height / 2 - 30, Integer))
            XtraProgressControl1.Location = XtraProgressControlLocation
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the session for status Id. The direction combo is cleared before refilling so
    ''' repeated calls do not duplicate items, and its index is the direction value, which assumes
    ''' the enum runs 0, 1, 2. The general configuration is loaded once and cached globally. An
    ''' error before the new BAL is assigned leaves the previous one in place. Finally always leaves
    ''' bEnableEvents True, even when called outside a guarded handler.
    ''' </summary>
    Public Sub InitData(ByVal Id As Integer)

        Try

            Me.EnableValidationButtons()

#Region "Importar en"

            Dim CFDDirections As String() = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))

            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each Direction As String In CFDDirections
                ImportDirectionComboBoxEdit.Properties.Items.Add(Direction)
            Next
            ImportDirectionComboBoxEdit.SelectedIndex = CInt(CFDDirection)

            Me.SetProgramMessage("Se carga la configuración general...")
            If MOD_General.gGeneralConfig Is Nothing Then MOD_General.gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

            ' Replaces any path picked through the processed-path button with the configured
            ' ImportedDirectory on every reload.
            ProcessedPathButtonEdit.Text = MOD_General.gGeneralConfig.ImportedDirectory
#End Region

            Me.SetProgramMessage("Cargando variables globales...")
            ' Id is cast straight to the status enum, so it must be a combo index that matches a
            ' declared value.
            ImportCFDBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL(CFDDirection, ProcessedPathButtonEdit.Text, CType(Id, eImportStatusCFD))
            ' The table is aliased, not copied, so rows the form adds afterwards belong to the
            ' BAL's table.
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn

            'Carga los archivos del directorio configurado
            If Directory.Exists(IIf(Path <> "", Path, MOD_General.gGeneralConfig.ImportInputDirectory)) Then
                ImportCFDBAL.LoadFilesFromDirectory(IIf(Path <> "", Path, MOD_General.gGeneralConfig.ImportInputDirectory))
            End If

            'Carga el barra de avance de procesamiento
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC610012.InitData: {0}", ex.Message))
        Finally
            Me.SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Chooses between two modes with ValidateXMLforWebService. When it is False, the BAL validates
    ''' its whole table locally, honouring ValidarSoloEnSAT, and returns without the PDF check, FTP
    ''' copy or receiver-name check below. When it is True, each grid row is validated through the
    ''' service proxy one at a time, results are merged back by file name, and a failure marks only
    ''' that row invalid.
    ''' </summary>
    Public Sub Validate()

        ' Revisa la configuracion para obtener si debe validar solo en el SAT
        ' o detallando cada campo de la informacion del comprobante
        ' -------------------------------------------------------------
        If MOD_General.gGeneralConfig Is Nothing Then MOD_General.gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If MOD_General.gGeneralConfig.ValidateXMLforWebService = False Then
            ImportCFDBAL.ValidarSoloEnSAT = MOD_General.gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
            Exit Sub
        End If
        ' -------------------------------------------------------------

        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then

            ' The proxy picks its active service once for the whole loop.
            Dim ServiceProxy As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy
            ServiceProxy.ActiveService = ServiceProxy.FacturakServiceActive()

            ' The loop walks the grid by focus, so it follows the grid's current sort and filter.
            ' IsLast is read before MoveNext so that the last visible row is still processed.
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

            SplashScreenManager1.ShowWaitForm()
            Try

            Dim IsLast As Boolean = False
            Dim rowIndex As Integer = 1
            Do Until IsLast

                Dim r As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow

                ' Group rows give no data row, and rows from any other table are skipped; rowIndex
                ' still advances for them.
                If r IsNot Nothing AndAlso r.Table IsNot Nothing AndAlso r.Table Is dtCFDIn Then

                    SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}", rowIndex, XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                    SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                    ' Clone copies only the schema, giving a one-row table with the session
                    ' columns to send to the service.
                    Dim dt As DataTable = dtCFDIn.Clone
                    Dim dr As DataRow = dt.NewRow
                    dr("num_doc") = r("num_doc")
                    dr("CreationDate") = r("CreationDate")
                    dr("CFDFileName") = r("CFDFileName")
                    dr("FileName") = r("FileName")
                    dr("CFDStruct") = r("CFDStruct")
                    dr("OriginalString") = r("OriginalString")
                    dr("Certificate") = r("Certificate")
                    dr("Folios") = r("Folios")
                    dr("DigitalSeal") = r("DigitalSeal")
                    dr("BasicContent") = r("BasicContent")
                    dr("IsValid") = r("IsValid")
                    dr("ResultMessage") = r("ResultMessage")
                    dr("Version") = r("Version")
                    dr("Imported") = r("Imported")
                    dr("InvoiceDate") = r("InvoiceDate")
                    dr("EmisorRFC") = r("EmisorRFC")
                    dr("EmisorRazonSocial") = r("EmisorRazonSocial")
                    dr("EmisorEmail") = r("EmisorEmail")
                    dr("ReceptorRFC") = r("ReceptorRFC")
                    dr("ReceptorRazonSocial") = r("ReceptorRazonSocial")
                    dr("Serie") = r("Serie")
                    dr("Folio") = r("Folio")
                    dr("UUID") = r("UUID")
                    dr("TotalAmount") = r("TotalAmount")
                    dr("Currency") = r("Currency")
                    dr("IsResultSent") = r("IsResultSent")
                    dr("IsActive") = r("IsActive")
                    dr("CFDDirection") = r("CFDDirection")
                    dr("CFDXMLString") = r("CFDXMLString")
                    dt.Rows.Add(dr)

                    Try

                        Dim dtResultCFDIn As DataTable
                        ' ValidarSoloEnSAT picks the service call. Direction and status come from
                        ' the combo indexes by cast, which relies on the service's status enum
                        ' having the same numbering as the local one.
                        If MOD_General.gGeneralConfig.ValidarSoloEnSAT Then
                            dtResultCFDIn = ServiceProxy.ValidateSATRequirementsWebService(CType(ImportDirectionComboBoxEdit.SelectedIndex, CLS_ComprobanteInfo.eCFDDirection), ProcessedPathButtonEdit.Text, CType(ComboBoxEditStatus.SelectedIndex, FacturakService.eImportStatusCFD), dt)
                        Else
                            dtResultCFDIn = ServiceProxy.ValidateSATRequirementsDetallado(CType(ImportDirectionComboBoxEdit.SelectedIndex, CLS_ComprobanteInfo.eCFDDirection), ProcessedPathButtonEdit.Text, CType(ComboBoxEditStatus.SelectedIndex, FacturakService.eImportStatusCFD), dt)
                        End If
                        ' Copies the service result's first row into every session row with this
                        ' FileName.
                        RefreshdtCFDIn(dtResultCFDIn, CStr(dr("FileName")))

                        '------- Se agrega validacion de archivo PDF
                        Dim PDFFullname As String = ""
                        ' Looks for a PDF with the XML's base name in the same folder, so
                        ' C:\in\A12.xml needs C:\in\A12.pdf, and a missing PDF overrides whatever
                        ' the service returned. When PDFs are not required, PDFFullname stays
                        ' empty and File.Exists returns False, so no PDF is copied below.
                        If MOD_General.gGeneralConfig.IsPDFRequired Then
                            PDFFullname = String.Format("{0}.pdf", System.IO.Path.Combine(System.IO.Path.GetDirectoryName(CStr(dr("CFDFileName"))), System.IO.Path.GetFileNameWithoutExtension(CStr(dr("CFDFileName")))))
                            If Not File.Exists(PDFFullname) Then
                                r("IsValid") = False
                                r("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                            End If
                        End If
                        '-------
                        'Indica que no ha sido importado
                        r("Imported") = 0
                        r("IsResultSent") = DBNull.Value

                        ' CBool throws on a null IsValid, and that lands in the Catch below, which
                        ' marks the row invalid.
                        If CBool(r("IsValid")) AndAlso ActivarFTP Then
                            Dim XmlFullname As String = CStr(r("CFDFileName"))
                            ' Example: C:\in\A12.xml from emitter RFC X is copied to
                            ' C:\in\FTP\X\A12.xml.
                            Dim TargetDirectory As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(CStr(r("CFDFileName"))), "FTP", CStr(r("EmisorRFC")))
                            CopyFileToDirectory(XmlFullname, TargetDirectory)
                            If File.Exists(PDFFullname) Then
                                ' The path is upper-cased before the extension swap, so
                                ' c:\in\a12.xml becomes C:\IN\A12.PDF; this relies on the file
                                ' system ignoring case.
                                XmlFullname = XmlFullname.ToUpper.Replace(".XML", ".PDF")
                                CopyFileToDirectory(XmlFullname, TargetDirectory)
                            End If

                        End If

                        ' DoEvents keeps the wait form and grid responsive between rows.
                        Application.DoEvents()

                        XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                    Catch gEx As Exception
                        ' Any failure in the service call, the PDF check or the FTP copy marks
                        ' only this row invalid with the exception text, and the loop moves on.
                        r("IsValid") = False
                        r("ResultMessage") = gEx.Message
                        'Indica que no ha sido importado
                        r("Imported") = 0
                        r("IsResultSent") = DBNull.Value
                    End Try

                End If

                IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                rowIndex += 1
            Loop

            ' Check that runs after the loop, only for one fixed license serial. It marks rows
            ' invalid when the receiver RFC equals the company RFC but the receiver name differs
            ' once commas and periods are removed. "X, S.A." and "X SA" compare equal, while "X
            ' SA" and "X S A" do not.
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "SIT9-3012-1K30-0001" Then

                Dim ParametrosInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo
                For Each r As DataRow In dtCFDIn.Rows
                    If r("ReceptorRFC") = ParametrosInfo.Rfc AndAlso r("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") <> ParametrosInfo.RazonSocial.Replace(",", "").Replace(".", "") Then
                        If r.Table.Columns.Contains("BasicContent") Then r("BasicContent") = False
                        r("IsValid") = False
                        r("ResultMessage") = "La Razon Social " + r("ReceptorRazonSocial") + " es diferente a " + ParametrosInfo.RazonSocial
                        r("Imported") = 0
                    End If
                Next
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

            End If
            Finally
            ' Closes the wait form even when a step outside the per-row Catch throws.
            SplashScreenManager1.CloseWaitForm()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Imports rows in grid order. A row proceeds when IsValidForImport accepts the loaded
    ''' comprobante or Forzar is set. VB's Or does not short-circuit, so LoadComprobante and
    ''' IsValidForImport run for every row even in force mode, and their exceptions still mark the
    ''' row failed. Row failures are recorded with SetVerificationStatus; only errors outside the
    ''' per-row Try close the wait form and propagate.
    ''' </summary>
    Private Sub Import()
        Try
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

            If MOD_General.gGeneralConfig Is Nothing Then MOD_General.gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' Used only to look up the Zalrevik project. Without a positive IdZalrevikProject, or
            ' when the lookup returns Nothing, ConnectionString stays empty.
            Dim ServiceProxy As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            ServiceProxy.LicenseServiceActive()
            Dim ProjectInfo As MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
            If MOD_General.gGeneralConfig.IdZalrevikProject > 0 Then
                ProjectInfo = ServiceProxy.GetProject(MOD_General.gGeneralConfig.IdZalrevikProject)
            End If

            Dim ConnectionString As String = String.Empty
            With ProjectInfo
                If ProjectInfo IsNot Nothing Then
                    ConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                End If
            End With

            Dim IsLast As Boolean = False
            Dim rowIndex As Integer = 1

            Dim dvValidateFiles As DataView = XtraImportCFDGrid1.ValidateFilesGridView.DataSource

            ' RowsCount only feeds the caption: it is every row in force mode, otherwise the rows
            ' with IsValid True. rowIndex advances only for rows that pass the gate, so the
            ' caption counts importable rows.
            Dim RowsCount As Integer = 0

            If Forzar = True Then
                RowsCount = dvValidateFiles.Table.Rows.Count
            Else
                RowsCount = dvValidateFiles.Table.Select("IsValid = True").Length
            End If

            SplashScreenManager1.ShowWaitForm()

            ImportCFDBAL.LoadSupplierInfo()

            Do Until IsLast
                Dim r As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", rowIndex, RowsCount))
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                ' These reads sit outside the per-row Try, so an exception here ends the whole run
                ' through the outer Catch instead of marking the row.
                Dim CFDFullName As String = r("CFDFileName").ToString.Trim
                Dim ComprobanteVersion As String = r("Version").ToString.Trim
                Dim idCFDIn As Integer = 0

                Try
                    'Carga el comprobante
                    If (ImportCFDBAL.IsValidForImport(ImportCFDBAL.LoadComprobante(CFDFullName, ComprobanteVersion), _
                                                      r, _
                                                      idCFDIn, _
                                                      Forzar, _
                                                      False, _
                                                      Nothing) Or Forzar) Then

                        Try

                            'Como el archivo se envió al FTP, lo mueve al directorio de trabajo
                            If Not File.Exists(CFDFullName) Then
                                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(CFDFullName, New System.Text.UTF8Encoding().GetBytes(r("CFDXMLString").ToString))
                            End If

                            ' Only a True result marks the row imported and leads to the Zalrevik
                            ' steps; on False this method records nothing for the row.
                            If ImportCFDBAL.ImportCFD(CFDFullName, ComprobanteVersion, r, "1", False, Nothing) = True Then

                                'Import Factura to Zalrevik
                                ImportCFDBAL.SetVerificationStatus(r, CType(eImportStatusCFD.Importado, Short), True, "Documento importado correctamente")

                                If MOD_General.gGeneralConfig IsNot Nothing Then
                                    ' Sending to Zalrevik needs both a project id and automatic
                                    ' sending enabled. UUID and InvoiceDate are cast first, so a
                                    ' null value throws and the per-row Catch marks the row
                                    ' failed.
                                    If MOD_General.gGeneralConfig.IdZalrevikProject > 0 AndAlso MOD_General.gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                        Dim UUIDToImportInZalrevik As String = CType(r("UUID"), String)
                                        Dim fechaComprobante As Date = CType(r("InvoiceDate"), Date)
                                        Dim CLS_ImportationBAL As New Business.Zalrevik.CLS_ImportationBAL(ConnectionString)
                                        Dim MsgResult As String = String.Empty
                                        ' All three directions start the same import from the file
                                        ' path. Only received invoices then flag the receipt
                                        ' IsInZalrevik, and only when Start returned an empty
                                        ' message, which counts as success. Any other direction
                                        ' leaves MsgResult empty.
                                        Select Case m_CFDDirection
                                            Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                                MsgResult = CLS_ImportationBAL.Start(r("CFDFileName").ToString.Trim)
                                            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                                MsgResult = CLS_ImportationBAL.Start(r("CFDFileName").ToString.Trim)
                                                If String.IsNullOrEmpty(MsgResult) Then SetReceiptImportedToZalrevikByUUID(CType(r("UUID"), String))
                                            Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                                MsgResult = CLS_ImportationBAL.Start(r("CFDFileName").ToString.Trim)
                                        End Select
                                        ' Start's message is appended to the row's result text
                                        ' after a space.
                                        r("ResultMessage") = r("ResultMessage") & " " & MsgResult

                                        ' Ahora, cancla en Zalrevik lo que se canceló en eFacturas

                                        If r("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then

                                            ' Cancellation continues only if GetSeCancelo reports
                                            ' success after CancelarFacturaImportada. The category
                                            ' string passed to StartCancelacion follows the
                                            ' direction.
                                            Dim M_Invoices As New CLS_Invoices
                                            M_Invoices.CancelarFacturaImportada(UUIDToImportInZalrevik, fechaComprobante)
                                            If M_Invoices.GetSeCancelo Then

                                                Dim M_Interface2Zalrevik As New CLS_Interface2Zalrevik
                                                Select Case m_CFDDirection
                                                    Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                                        Dim SeImporto As Integer = 1
                                                        M_Interface2Zalrevik.StartCancelacion(UUIDToImportInZalrevik, ConnectionString, SplashScreenManager1, "Clientes", SeImporto)
                                                    Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                                        Dim SeImporto As Integer = 1
                                                        M_Interface2Zalrevik.StartCancelacion(UUIDToImportInZalrevik, ConnectionString, SplashScreenManager1, "Proveedores", SeImporto)
                                                    Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                                        Dim SeImporto As Integer = 1
                                                        M_Interface2Zalrevik.StartCancelacion(UUIDToImportInZalrevik, ConnectionString, SplashScreenManager1, "Recibos de Nómina", SeImporto)
                                                End Select

                                                ' The matching master record, found by UUID through
                                                ' the Zalrevik connection, is flagged as cancelled
                                                ' and logged. For Serie "A" and Folio "15" the log
                                                ' entry names A15.xml.
                                                Dim GM_Bal As New Business.CLS_gMaestraBAL
                                                Dim gm As New Entity.CLS_gMaestraInfo
                                                gm = GM_Bal.GetEntityObjectsByUUID(CType(r("UUID"), String), ConnectionString)

                                                If Not gm Is Nothing AndAlso gm.ID > 0 Then
                                                    gm.Cancelado = True
                                                    gm.Informacion = "Cancelado"
                                                    GM_Bal.Save(gm, Nothing, Nothing, ConnectionString)
                                                    Business.CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", gm.Serie, gm.Folio), "", 0, "Válido", gm.Origen, "")
                                                End If

                                            End If

                                        End If


                                    End If
                                End If
                            End If

                        Catch ex As Exception
                            ' Rethrowing sends import and Zalrevik errors to the per-row Catch,
                            ' which records them on the row. The follow-up checks below are
                            ' skipped for that row.
                            Throw
                        End Try

                        Try

                            ' ValInterna is treated as a 1-based position in the "ValInterna"
                            ' procedure list; "0", "-1", an empty string and Nothing disable the
                            ' step. Example: "2" runs "usp_" plus the name of list item 1. The
                            ' procedure receives @NUMDOC and returns @VAL, and a null @VAL is read
                            ' as "0".
                            If (Not MOD_General.gGeneralConfig.ValInterna Is Nothing) AndAlso (MOD_General.gGeneralConfig.ValInterna <> "0") AndAlso (MOD_General.gGeneralConfig.ValInterna <> "-1") _
                                    AndAlso (MOD_General.gGeneralConfig.ValInterna <> "") Then

                                Dim RevisionControlInternaProcedure As New List(Of MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)
                                RevisionControlInternaProcedure = New MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL().GetEntityLists("ValInterna")

                                Dim RevisionControlInternaParameters As New Hashtable
                                Dim RevisionControlInternaResult As New Hashtable


                                RevisionControlInternaParameters.Add("@NUMDOC", r("NUM_DOC"))
                                RevisionControlInternaResult.Add("@VAL", 0)

                                PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_" & RevisionControlInternaProcedure(Convert.ToInt32(MOD_General.gGeneralConfig.ValInterna) - 1).Name, RevisionControlInternaParameters, RevisionControlInternaResult, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 0)
                                Dim mVal As String = CStr(If(IsDBNull(RevisionControlInternaResult("@VAL")), "0", RevisionControlInternaResult("@VAL")))

                                'uso de una fncion que vea la bd para que el numero de val interna sea en la que se encuentra
                                ImportCFDBAL.ValInterna(mVal, CLng(r("NUM_DOC")))

                            End If
                        Catch ex As Exception
                        End Try

                        'Validar Listas SAT 
                        Try
                            ' The result of ListasRFC is used late-bound, so it must expose Count
                            ' and enumerate integers. Example: items 3 and 7 give "3,7", stored
                            ' for the row's NUM_DOC. Every error here is ignored.
                            Dim ListaRFC As Object = ImportCFDBAL.ListasRFC(CStr(r("EmisorRFC")))

                            If (ListaRFC IsNot Nothing AndAlso ListaRFC.Count > 0) Then

                                Dim ListStrings As String = ""
                                For Each DoubtItem As Integer In ListaRFC
                                    ListStrings += IIf(ListStrings.Length = 0, "", ",") + DoubtItem.ToString
                                Next

                                Try
                                    ImportCFDBAL.UpdInLista(ListStrings, CType(r("NUM_DOC"), Long))
                                Catch
                                End Try

                            End If
                        Catch
                        End Try

                        'Validar Factura
                        Try
                            ' The revalidation and initial-status steps each have their own empty
                            ' Catch, so one failure neither stops the others nor changes the row's
                            ' status.
                            Dim objEficiente As New CLS_Invoices
                            objEficiente.ValidarContraElSATSinMsj(CStr(r("NUM_DOC")))
                        Catch
                        End Try



                        Try
                            Dim ImportComprobantes As New BusinessLayer.CLS_ComprobanteBAL
                            ImportComprobantes.SetEstatusIni(Convert.ToInt32(r("NUM_DOC")))
                        Catch
                        End Try

                        rowIndex += 1
                    End If

                Catch exe As Exception
                    ' A failed import is still stored with the Importado status code, but with
                    ' False and the message prefixed "Importación:".
                    ImportCFDBAL.SetVerificationStatus(r, CType(eImportStatusCFD.Importado, Short), False, String.Format("Importación: {0}", exe.Message))
                Finally
                    ' Runs for every row, imported or not. IsLast is read before the move so that
                    ' the last visible row ends the loop, and the table refresh follows the move.
                    IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    Application.DoEvents()
                    RefreshdtCFDIn(dvValidateFiles.Table, CFDFullName)
                End Try

            Loop

        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Throw
        End Try

        ' This has its own Try so that a failure to close is ignored. On an earlier exception the
        ' Catch above has already closed the wait form before rethrowing.
        Try
            SplashScreenManager1.CloseWaitForm()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Looks up the received comprobante by UUID under "eFact_ReceivedCFD" and saves it with
    ''' IsInZalrevik set; a missing record is ignored. Errors are rethrown with the method name as
    ''' prefix. In Import that marks the row as failed even though the Zalrevik import has already
    ''' succeeded.
    ''' </summary>
    Private Sub SetReceiptImportedToZalrevikByUUID(ByVal uuid As String)
        Try

            Dim BAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Dim Comprobante As CLS_ComprobanteInfo = BAL.GetComprobante(uuid, "eFact_ReceivedCFD")
            If Comprobante IsNot Nothing Then
                Comprobante.IsInZalrevik = True
                BAL.Save(Comprobante, "eFact_ReceivedCFD")
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row of dtCFDInRows into every session row whose FileName matches. Single
    ''' quotes are doubled for the Select filter, so a'b.xml is searched as 'a''b.xml', and a
    ''' Nothing name matches empty names. num_doc, CreationDate, CFDFileName, FileName and
    ''' CFDXMLString are left untouched. If rows match but dtCFDInRows has no rows, Rows(0) throws.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        If dtCFDInRows IsNot Nothing Then
            Dim drs() As DataRow = dtCFDIn.Select(String.Format("Filename = '{0}'", If(FileName, "").Replace("'", "''")))
            For Each dr As DataRow In drs
                dr("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                dr("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                dr("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                dr("Folios") = dtCFDInRows.Rows(0)("Folios")
                dr("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                dr("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                dr("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                dr("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                dr("Version") = dtCFDInRows.Rows(0)("Version")
                dr("Imported") = dtCFDInRows.Rows(0)("Imported")
                dr("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                dr("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                dr("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                dr("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                dr("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                dr("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                dr("Serie") = dtCFDInRows.Rows(0)("Serie")
                dr("Folio") = dtCFDInRows.Rows(0)("Folio")
                dr("UUID") = dtCFDInRows.Rows(0)("UUID")
                dr("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                dr("Currency") = dtCFDInRows.Rows(0)("Currency")
                dr("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                dr("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                dr("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
            Next
        End If
    End Sub

    Private Function MessageBoxControler(ByVal MessageString As String) As String
        If Not m_AutoProcess Then
        End If
    End Function

    ''' <summary>
    ''' Adds each *.xml in the folder, top level only, whose full path is not already in
    ''' CfdFileName; with a three-letter pattern, .NET also matches longer extensions that begin
    ''' with .xml. A missing or empty directory throws. Every error is written to the console and
    ''' rethrown with a prefix. The wait form opens only when files exist and is closed in Finally.
    ''' </summary>
    Public Function LoadFilesFromDirectory(InputDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                Dim fileEntries As String() = Directory.GetFiles(InputDirectory, "*.xml")
                If fileEntries IsNot Nothing AndAlso fileEntries.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()

                    Dim rowIndex As Integer = 1
                    For Each f As String In fileEntries
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", rowIndex, fileEntries.Length))
                        SplashScreenManager1.SetWaitFormDescription(f & "...")
                        Dim Filter As String = String.Format("{0}='{1}'", "CfdFileName", f.Replace("'", "''"))
                        Dim dr() As DataRow = dtCFDIn.Select(Filter)
                        If dr IsNot Nothing AndAlso dr.Length = 0 Then
                            Dim fi As New System.IO.FileInfo(f)
                            If fi.Exists Then
                                Dim xmlDR As DataRow = dtCFDIn.NewRow
                                xmlDR("CfdFileName") = f
                                If dtCFDIn.Columns.Contains("FileName") Then
                                    xmlDR("FileName") = fi.Name
                                End If
                                xmlDR("CFDXMLString") = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(fi.FullName, Nothing)
                                dtCFDIn.Rows.Add(xmlDR)
                            End If
                        End If
                        rowIndex += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim ErrorDescription As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(ErrorDescription)
            Throw New Exception(ErrorDescription)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies FileName into TargetDirectory, creating the folder if needed and replacing any file
    ''' with the same name. The case-insensitive path comparison skips the copy when source and
    ''' destination are the same file, which the delete would otherwise remove before the copy.
    ''' Errors are rethrown with a prefix, so in Validate a failed copy marks the row invalid.
    ''' </summary>
    Public Sub CopyFileToDirectory(FileName As String, TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) And System.IO.File.Exists(FileName) Then
                Dim fi As New System.IO.FileInfo(FileName)
                If Not System.IO.Directory.Exists(TargetDirectory) Then
                    System.IO.Directory.CreateDirectory(TargetDirectory)
                End If
                Dim NewFileName As String = System.IO.Path.Combine(TargetDirectory, fi.Name)
                If String.Compare(FileName, NewFileName, True) <> 0 Then
                    If System.IO.File.Exists(NewFileName) Then
                        System.IO.File.Delete(NewFileName)
                    End If
                    System.IO.File.Copy(FileName, NewFileName)
                End If
            End If
        Catch ex As Exception
            Dim ErrorDescription As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(ErrorDescription)
            Throw New Exception(ErrorDescription)
        End Try
    End Sub

    ''' <summary>
    ''' Same send gate as SendResponseToSuppliers, but asks the BAL to send acknowledgements to
    ''' suppliers. All errors are swallowed with no message or log.
    ''' </summary>
    Private Sub EviaAcuseAProveedores()
        Try
            'Envia la respuesta a proveedores
            Me.SetProgramMessage("Enviando acuse a proveedores...")

            Dim dtRowsForImport() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SendRespose As Boolean = False
            If dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0 Then
                SendRespose = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SendRespose = True
                End If
            End If

            If (dtRowsForImport IsNot Nothing AndAlso dtRowsForImport.Length > 0) OrElse SendRespose Then
                ImportCFDBAL.EnviaAcuseAProveedores()
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
