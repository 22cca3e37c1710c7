' Windows form that loads CFD invoice XML files into a table, checks them against SAT requirements
' (locally or through a web service), imports them, mails results to suppliers and an
' administrator, and saves the session. Files come from a file dialog, a chosen directory or the
' configured input directory, and each becomes a row in dtCFDIn. That table is the same object as
' ImportCFDBAL.ImportCFDXMLTable and is the grid's data source, so every step reads and writes one
' shared table. InitData must run first, because it builds ImportCFDBAL and binds the grid and
' progress control; the status filter and delete both rerun it, which replaces the table. Each
' bar-button handler clears the global bEnableEvents flag on entry and restores it in Finally, so
' a click during a running operation does nothing. With AutoProcess set, Load can start the full
' validate, import, send and save run without prompts.
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars

Public Class xCUS010010

    ''' <summary>
    ''' Public switch read only inside the web-service branch of Validate; when True, each valid XML
    ''' (and its PDF, if present) is copied into an FTP\&lt;EmisorRFC&gt; folder beside the source
    ''' file. It defaults to False, so no copy happens unless a caller sets it.
    ''' </summary>
    Public ActivarFTP As Boolean = False

#Region " Properties "

    ''' <summary>
    ''' Check-box selection helper attached to the grid when a non-first status is filtered.
    ''' EliminarBarLargeButtonItem passes it to DeleteInvalidSelection and clears it afterwards.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Business object rebuilt by every InitData call. Its ImportCFDXMLTable holds the rows shown
    ''' in the grid, and its ProgressTable drives XtraProgressControl1.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once in Load and kept for the form's lifetime. It handles supplier emailing and
    ''' deletion of invalid selections, separately from ImportCFDBAL.
    ''' </summary>
    Private importCFD As CLS_ImportCFD
    ''' <summary>
    ''' Alias of ImportCFDBAL.ImportCFDXMLTable, assigned in InitData. Rows added here are the rows
    ''' the BAL validates, imports and saves.
    ''' </summary>
    Private dtCFDIn As DataTable

    ''' <summary>
    ''' Set only after SaveAndFinish succeeds, and reset by EnableValidationButtons when the grid
    ''' becomes empty. FormClosing uses it to decide whether to offer saving.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean

#Region " Parameter Properties Region "

    ''' <summary>
    ''' Chooses whether documents are treated as output, input or payroll. InitData also uses its
    ''' integer value as the index of the direction combo box, and Import uses it to pick the
    ''' category passed to the import and cancellation calls.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Private m_CFDImportStatus As eImportStatusCFD
    ''' <summary>
    ''' When True, informational message boxes are suppressed, closing saves without asking, and
    ''' Load may start the whole process by itself.
    ''' </summary>
    Private m_AutoProcess As Boolean = False

    Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

    Public Property CFDImportStatus() As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(ByVal value As eImportStatusCFD)
            m_CFDImportStatus = value
        End Set
    End Property

    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(ByVal value As Boolean)
            m_AutoProcess = value
        End Set
    End Property
#End Region

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Closing with an unsaved, non-empty grid always routes through SaveAndFinish, except when the
    ''' user answers No. In that case the close is cancelled, so the form stays open with its data.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not SessionHasBeenSaved Then

            ' An empty grid closes without any save; the check also avoids a null DataSource cast
            ' on a form that never loaded files.
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                ' GetChanges returns Nothing when no row was added, modified or deleted since the
                ' last AcceptChanges, which separates edited sessions from untouched ones.
                Dim ChangesDT As DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges()
                If ChangesDT IsNot Nothing AndAlso ChangesDT.Rows.Count > 0 Then

                    If m_AutoProcess Then 'If Auto Process Save and Exit without asking
                        ' PerformClick runs the save handler only while bEnableEvents is True. If
                        ' another handler is still running, the click does nothing and the form
                        ' closes unsaved.
                        SaveAndFinishBarLargeButtonItem.PerformClick()
                        Exit Sub
                    End If

                    Dim result As DialogResult = MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                    Else
                        SaveAndFinishBarLargeButtonItem.PerformClick()
                    End If
                Else
                    ' A grid with rows but no pending changes is still saved, without a prompt.
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' bStart makes the body run only on the first Load. The status combo is filled before InitData
    ''' because InitData receives its selected index as the status id.
    ''' </summary>
    Private Sub xFEC610014_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Name
                Try
                    importCFD = New CLS_ImportCFD
                    ' Loads the reception interface configuration into a global. Its AutoStart and
                    ' CloseWhenFinish flags are read here and at the end of StartProcess.
                    gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration

                    Dim ImportStatus As String() = [Enum].GetNames(GetType(eImportStatusCFD))
                    ' Items are the enum names in declaration order, so SelectedIndex 0 is the
                    ' first eImportStatusCFD name. EliminarBarLargeButtonItem later compares the
                    ' edit value with the Invalid name as a string.
                    For Each ImportStatusString In ImportStatus : ComboBoxEditStatus.Properties.Items.Add(ImportStatusString) : Next
                    ComboBoxEditStatus.SelectedIndex = 0
                    InitData(ComboBoxEditStatus.SelectedIndex)
                    ' Auto-process either starts the full run, when AutoStart is set, or closes
                    ' the form after a warning when no interface configuration exists. Without
                    ' AutoProcess the form just waits for the user.
                    If m_AutoProcess Then
                        If gInterfaseBetaConfig IsNot Nothing Then
                            If gInterfaseBetaConfig.AutoStart Then
                                StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            MessageBox.Show("No se ha configurado [Interfaz Recepcion].", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.Close()
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610012.Load: {0}", ex.Message))
                Finally
                    ' The Finally always restores the guard and cursor, even if the configuration
                    ' load throws. Otherwise every later button would stay disabled.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
#End Region

#Region " Barbuttons Events "

    ''' <summary>
    ''' Adds one row per selected file that still exists, storing the full path, the bare name (only
    ''' if the table has a FileName column) and the file text. Unlike LoadFilesFromDirectory, it
    ''' does not look up an existing row with the same path before adding.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                ' The last argument enables multi-selection, so Files can hold several paths;
                ' blank entries are skipped below.
                Dim Files As String() = CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
                For Each File As String In Files
                    If Not String.IsNullOrEmpty(File) Then
                        Dim FILE_instance As New FileInfo(File)
                        If FILE_instance.Exists Then
                            Dim drDocs As DataRow = dtCFDIn.NewRow()
                            drDocs("CFDFileName") = File
                            If dtCFDIn.Columns.Contains("FileName") Then
                                drDocs("FileName") = FILE_instance.Name()
                            End If
                            drDocs("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(File, Nothing)
                            dtCFDIn.Rows.Add(drDocs)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format("SelectFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads every *.xml file of a user-chosen folder through the form's own
    ''' LoadFilesFromDirectory. An empty selection does nothing.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim TempDirectory As String = CLS_Directory.SelectPath()
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(TempDirectory) Then LoadFilesFromDirectory(TempDirectory)
            Catch ex As Exception
                MessageBox.Show(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#Region " MainProcess Barbuttons Events "

    ''' <summary>
    ''' Full unattended pipeline: validate, import through the BAL's multi-RFC routine, mail
    ''' suppliers and administrator, then save. It runs only when the shared table has rows. Closing
    ''' afterwards depends solely on CloseWhenFinish, so the form can close even when there was
    ''' nothing to process.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then

                    SetProgramMessage("Validando los requerimientos del SAT...")
                    ' Calls this class's own Validate below, which fills IsValid and ResultMessage
                    ' that the import step relies on.
                    Me.Validate()

                    SetProgramMessage("Intentando la importación de facturas...")
                    ' Uses ImportCFDBAL.ImportCFDs_MultiRFC, not the form's Import routine, so the
                    ' per-row post-processing in Import is not part of this path.
                    ImportCFDBAL.ImportCFDs_MultiRFC()

                    SetProgramMessage("Enviando resultados a los proveedores...")
                    ' False means non-interactive: the sent-mail count is not shown.
                    SendResponseToSuppliers(False)

                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator(False)

                    ' The guard is reopened just for the save click so its handler passes the
                    ' bEnableEvents check. It is closed again so this handler's Finally is the one
                    ' that finally restores it.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False
                End If

                If gInterfaseBetaConfig IsNot Nothing Then
                    If gInterfaseBetaConfig.CloseWhenFinish Then
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Validates the loaded rows with the progress control centred and shown, then recomputes which
    ''' buttons apply to the new IsValid and Imported values.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True
                    SetProgramMessage("Validando facturas...")
                    Validate()
                    EnableValidationButtons()
                    If Not m_AutoProcess Then MessageBox.Show("Proceso de validación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los archivos a validar.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                XtraProgressControl1.Visible = False
                ' Validate's web-service branch opens a wait form. If it threw before closing it,
                ' the form is closed here so it does not stay on screen.
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the form's row-by-row Import over the grid and refreshes it so per-row results become
    ''' visible. Nothing happens when no files are loaded.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If bEnableEvents Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True
                    SetProgramMessage("Importando documentos...")
                    Import()
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    If Not m_AutoProcess Then MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los arcivos a validar")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Manual sending: the supplier count is reported (InteractiveMode True), the administrator
    ''' report is sent silently.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SendResponseToSuppliers(True)
                SendReportToAdministrator(False)
            Catch ex As Exception
                MessageBox.Show(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Delegates persistence to ImportCFDBAL.SaveAndFinishSesion and marks the session saved, which
    ''' stops FormClosing from prompting again. DoEvents lets the grid repaint before the handler
    ''' returns.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Guardando y terminando esta sesion...")
                ImportCFDBAL.SaveAndFinishSesion()
                SessionHasBeenSaved = True
                If Not m_AutoProcess Then MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletion is attempted only when the status filter shows Invalid rows. InitData then runs in
    ''' every case to reload the table, and the check-mark selection is cleared in Finally.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 AndAlso ComboBoxEditStatus.EditValue = CType(eImportStatusCFD.Invalid, eImportStatusCFD).ToString Then
                    ' The helper returns how many XML were deleted; zero produces the hint to save
                    ' the session first.
                    If importCFD.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                InitData(ComboBoxEditStatus.SelectedIndex)
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the grid's print preview of the current view, filters and grouping included.
    ''' </summary>
    Private Sub ReportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(String.Format("ReportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Fills the processed-files path that InitData passes to the BAL and that Validate passes to
    ''' the web service.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ProcessedPathButtonEdit.Text = CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region " Form General Events "

    ''' <summary>
    ''' Any data-source change, such as a new table from InitData, re-evaluates the button states.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Re-centres the progress control once the user finishes resizing.
    ''' </summary>
    Private Sub xFEC610014_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        RelocateProgressControl()
    End Sub

#Region " Init Main Data "

    ''' <summary>
    ''' Reloads the table for the chosen status. The first status hides deletion and removes the
    ''' check-box column; any other status enables deletion and attaches a GridCheckMarksSelection,
    ''' which adds a CheckMarkSelection column unless one is already there.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(ComboBoxEditStatus.SelectedIndex)
        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
            Dim CheckMarkSelectionColumn As New DevExpress.XtraGrid.Columns.GridColumn
            ' ColumnByFieldName returns Nothing when no such column exists; Contains(Nothing) is
            ' then False, so nothing is removed.
            CheckMarkSelectionColumn = XtraImportCFDGrid1.ValidateFilesGridView.Columns.ColumnByFieldName("CheckMarkSelection")
            If XtraImportCFDGrid1.ValidateFilesGridView.Columns.Contains(CheckMarkSelectionColumn) Then
                XtraImportCFDGrid1.ValidateFilesGridView.Columns.Remove(CheckMarkSelectionColumn)
            Else
            End If
        Else
            EliminarBarLargeButtonItem.Enabled = True
            Dim CheckMarkSelectionColumn As New DevExpress.XtraGrid.Columns.GridColumn
            CheckMarkSelectionColumn = XtraImportCFDGrid1.ValidateFilesGridView.Columns.ColumnByFieldName("CheckMarkSelection")
            If Not XtraImportCFDGrid1.ValidateFilesGridView.Columns.Contains(CheckMarkSelectionColumn) Then
                ' Created only when the column is absent, so filtering twice on a non-first status
                ' keeps the existing helper instead of adding a second column.
                TempGridCheckMarksSelection = New GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the validation details for the grid's current row through the grid control's own
    ''' routine.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                XtraImportCFDGrid1.PrintRowValidation()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Recomputes button availability from the grid row count, then narrows Import and Send using
    ''' the shared table's contents. Called after validation, on data-source changes and at the
    ''' start of InitData.
    ''' </summary>
    Private Sub EnableValidationButtons()

        ValidateBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ImportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SendResponseBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        ReportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SaveAndFinishBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing Then
            ' The filter matches rows whose IsValid is set to either value, which excludes rows
            ' never validated (null). Import is enabled once at least one row has a verdict.
            Dim Rows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = (Rows IsNot Nothing AndAlso Rows.Length > 0)

            Dim ImportedRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            ' Supplier replies are allowed only for input direction, and only once some row has an
            ' Imported value. Validate sets that value to 0, so a validated input batch already
            ' qualifies.
            SendResponseBarLargeButtonItem.Enabled = (CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Input) AndAlso (ImportedRows IsNot Nothing AndAlso ImportedRows.Length > 0)
        End If

        ' An emptied grid starts a new unsaved session, so the closing prompt applies again to the
        ' next batch.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then SessionHasBeenSaved = False
    End Sub

    ''' <summary>
    ''' Mails per-supplier results for the whole shared table. When no row has an Imported value,
    ''' the user is asked first; in auto-process mode the question is skipped and nothing is sent.
    ''' Errors are shown only in interactive mode and are otherwise swallowed.
    ''' </summary>
    Private Sub SendResponseToSuppliers(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            ' Rows with Imported 0 or 1 are those that went through validation or import. Null
            ' means never processed.
            Dim Rows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim CanProceed As Boolean = False
            If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
                CanProceed = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then CanProceed = True
            End If

            If (Rows IsNot Nothing AndAlso Rows.Length > 0) OrElse CanProceed Then
                ' Returns the number of emails sent, which drives the success or failure message.
                Dim EmailsSent As Integer = importCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If EmailsSent > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", EmailsSent), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If
            End If
        Catch ex As Exception
            If Not m_AutoProcess Then MessageBox.Show(String.Format("SendResponseToSuppliers: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same gate as SendResponseToSuppliers, but sends one summary to the address in the interface
    ''' configuration's EmailForResults. The False argument is passed straight to
    ''' SendResultsToAdmin.
    ''' </summary>
    Private Sub SendReportToAdministrator(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            Dim Rows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim CanProceed As Boolean = False
            If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
                CanProceed = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then CanProceed = True
            End If

            If (Rows IsNot Nothing AndAlso Rows.Length > 0) OrElse CanProceed Then
                ' gInterfaseBetaConfig is loaded in Load. If it is Nothing here, the resulting
                ' exception takes the Catch path below.
                Dim EmailsSent As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If EmailsSent > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", EmailsSent), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If
            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
            Else
                ' In auto-process mode failures go to the Windows Application event log as
                ' Error entries.
                LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Centres the 60-pixel-offset progress control on the form. Width / 2 is a Double, converted
    ''' to Integer by banker's rounding, e.g. width 801 gives 400.5 - 30 = 370.5, which becomes 370.
    ''' Forms 60 pixels or smaller keep the old location.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            Dim NewLocation As New Point((Me.Width / 2) - 30, (Me.Height / 2) - 30)
            XtraProgressControl1.Location = NewLocation
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all session state for status id Id: fills the direction combo, loads the general
    ''' configuration once into a global, creates a new ImportCFDBAL, rebinds the grid to its table,
    ''' adds the configured input directory's files, and rebinds the progress control. Errors are
    ''' shown, not rethrown.
    ''' </summary>
    Public Sub InitData(ByVal Id As Integer)
        Try

            ' Runs before the new table exists, so it still reflects the previous ImportCFDBAL;
            ' the grid's DataSourceChanged event re-runs it later.
            EnableValidationButtons()

            Dim CFDDirections() As String = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each CFDDirectionString In CFDDirections : ImportDirectionComboBoxEdit.Properties.Items.Add(CFDDirectionString) : Next
            ' Relies on the enum values matching the order of its names starting at 0. A direction
            ' whose value is 1 selects the second name.
            ImportDirectionComboBoxEdit.SelectedIndex = CInt(CFDDirection)

            SetProgramMessage("Se carga la configuración general...")
            ' Loaded only when the global is still Nothing, so configuration changes made
            ' elsewhere are not picked up until it is cleared.
            If gGeneralConfig Is Nothing Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory

            SetProgramMessage("Cargando variables globales...")
            ' Each call discards the previous BAL and its rows. Unsaved rows are lost unless
            ' SaveAndFinish ran before a filter or delete.
            ImportCFDBAL = New CLS_ImportCFDBAL(CFDDirection, ProcessedPathButtonEdit.Text, Id)
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn

            If Directory.Exists(gGeneralConfig.ImportInputDirectory) Then
                ' Uses the BAL's own directory loader. The form's LoadFilesFromDirectory is only
                ' used by the directory button.
                ImportCFDBAL.LoadFilesFromDirectory(gGeneralConfig.ImportInputDirectory)
            End If

            ' Bindings are cleared first because adding a second binding to the same property
            ' throws. The new bindings point at the new BAL's ProgressTable.
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC610012.InitData: {0}", ex.Message))
        Finally
            SetProgramMessage("")

            ' Reopens the guard. When InitData is called from inside a button handler, events are
            ' re-enabled before that handler's own Finally runs.
            bEnableEvents = True

            Me.Cursor = Cursors.Default

            XtraProgressControl1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Public replacement for the form's Validate, called by the validate and start buttons.
    ''' Without ValidateXMLforWebService the BAL validates the whole table locally. Otherwise each
    ''' grid row is sent to the Facturak service one at a time and the answer is copied back into
    ''' that row, with the PDF, FTP and license-specific checks added afterwards.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
        If Not gGeneralConfig.ValidateXMLforWebService Then
            ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
        Else

#Region " New Code Validate Files Using the Web Service "
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                Dim FacturakSRV As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy()
                ' The service reports whether it is active, and that result is stored on the proxy
                ' before any validation call.
                FacturakSRV.ActiveService = FacturakSRV.FacturakServiceActive()

                ' Walks the grid rather than the table, so only rows visible under the current
                ' filter and sort are validated, in display order.
                XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
                SplashScreenManager1.ShowWaitForm()
                Dim FromFirst As Boolean = False
                ' Index only numbers the caption ("factura 3 de 10"); RowCount includes group rows
                ' when the grid is grouped.
                Dim Index As Integer = 1
                While Not FromFirst
                    Dim drDoc As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                    ' Group rows have no data row, and rows from a table replaced by InitData are
                    ' ignored, so only rows of the current dtCFDIn are sent.
                    If drDoc IsNot Nothing AndAlso drDoc.Table IsNot Nothing AndAlso drDoc.Table Is dtCFDIn Then
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}", Index, XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                        SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                        ' Clone copies only the schema, so dtDocs is an empty table of the same
                        ' shape that receives a one-row copy of the focused document for the
                        ' service call.
                        Dim dtDocs As DataTable = dtCFDIn.Clone()
                        Dim drDocs As DataRow = dtDocs.NewRow()
                        drDocs("num_doc") = drDoc("num_doc")
                        drDocs("CreationDate") = drDoc("CreationDate")
                        drDocs("CFDFileName") = drDoc("CFDFileName")
                        drDocs("FileName") = drDoc("FileName")
                        drDocs("CFDStruct") = drDoc("CFDStruct")
                        drDocs("OriginalString") = drDoc("OriginalString")
                        drDocs("Certificate") = drDoc("Certificate")
                        drDocs("Folios") = drDoc("Folios")
                        drDocs("DigitalSeal") = drDoc("DigitalSeal")
                        drDocs("BasicContent") = drDoc("BasicContent")
                        drDocs("IsValid") = drDoc("IsValid")
                        drDocs("ResultMessage") = drDoc("ResultMessage")
                        drDocs("Version") = drDoc("Version")
                        drDocs("Imported") = drDoc("Imported")
                        drDocs("InvoiceDate") = drDoc("InvoiceDate")
                        drDocs("EmisorRFC") = drDoc("EmisorRFC")
                        drDocs("EmisorRazonSocial") = drDoc("EmisorRazonSocial")
                        drDocs("EmisorEmail") = drDoc("EmisorEmail")
                        drDocs("ReceptorRFC") = drDoc("ReceptorRFC")
                        drDocs("ReceptorRazonSocial") = drDoc("ReceptorRazonSocial")
                        drDocs("Serie") = drDoc("Serie")
                        drDocs("Folio") = drDoc("Folio")
                        drDocs("UUID") = drDoc("UUID")
                        drDocs("TotalAmount") = drDoc("TotalAmount")
                        drDocs("Currency") = drDoc("Currency")
                        drDocs("IsResultSent") = drDoc("IsResultSent")
                        drDocs("IsActive") = drDoc("IsActive")
                        drDocs("CFDDirection") = drDoc("CFDDirection")
                        drDocs("CFDXMLString") = drDoc("CFDXMLString")
                        dtDocs.Rows.Add(drDocs)
                        Try
                            Dim dsValidatedDocument As DataTable
                            If gGeneralConfig.ValidarSoloEnSAT Then
                                ' ValidarSoloEnSAT selects the SAT-only service method, otherwise
                                ' the detailed one. Both receive the direction index, processed
                                ' path, status index and the one-row table.
                                dsValidatedDocument = FacturakSRV.ValidateSATRequirementsWebService(ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, ComboBoxEditStatus.SelectedIndex, dtDocs)
                            Else
                                dsValidatedDocument = FacturakSRV.ValidateSATRequirementsDetallado(ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, ComboBoxEditStatus.SelectedIndex, dtDocs)
                            End If
                            ' The result is written back to this grid row only.
                            RefreshdtCFDIn(dsValidatedDocument, New DataRow() {drDoc})

                            Dim PDF As String = ""
                            If gGeneralConfig.IsPDFRequired Then
                                ' Builds the expected PDF path as same folder, same base name,
                                ' .pdf extension, e.g. C:\in\A15.xml expects C:\in\A15.pdf. A
                                ' missing PDF makes the row invalid even if the service accepted
                                ' it.
                                PDF = CStr(String.Format("{0}.pdf", IO.Path.Combine(IO.Path.GetDirectoryName(CType(drDocs("CFDFileName"), String)), IO.Path.GetFileNameWithoutExtension(CType(drDocs("CFDFileName"), String)))))
                                If Not System.IO.File.Exists(PDF) Then
                                    drDoc("IsValid") = False
                                    drDoc("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                                End If
                            End If

                            ' Every validated row gets Imported 0 and a null IsResultSent, marking
                            ' it processed but not yet imported or reported. The Send buttons
                            ' filter on exactly these values.
                            drDoc("Imported") = 0
                            drDoc("IsResultSent") = DBNull.Value
                            If CType(drDoc("IsValid"), Boolean) = True AndAlso ActivarFTP Then

                                Dim File As String = CType(drDoc("CFDFileName"), String)
                                ' The FTP target is <xml folder>\FTP\<EmisorRFC>, both resolved to
                                ' full paths before comparison.
                                Dim FtpRoot As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(CType(drDoc("CFDFileName"), String)), "FTP"))
                                Dim Folder As String = Path.GetFullPath(Path.Combine(FtpRoot, CType(drDoc("EmisorRFC"), String)))
                                ' Copies only when the RFC folder resolves inside the FTP root. An
                                ' EmisorRFC with ".." segments or a rooted path resolves elsewhere
                                ' and the copy is skipped.
                                If Folder.StartsWith(FtpRoot.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
                                    CopyFileToDirectory(File, Folder)
                                    If System.IO.File.Exists(PDF) Then
                                        ' Derives the PDF name by upper-casing the whole path and
                                        ' replacing .XML, e.g. c:\in\a15.xml becomes
                                        ' C:\IN\A15.PDF. If no PDF was required, PDF is empty and
                                        ' File.Exists("") is False, so only the XML is copied.
                                        File = File.ToUpper.Replace(".XML", ".PDF")
                                        CopyFileToDirectory(File, Folder)
                                    End If
                                End If
                            End If

                            Application.DoEvents()
                            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                        Catch ex As Exception
                            ' Any failure for this row, including a service error or an empty
                            ' result table, marks only this row invalid with the exception text,
                            ' and the loop continues.
                            drDoc("IsValid") = False
                            drDoc("ResultMessage") = ex.Message
                            drDoc("Imported") = 0
                            drDoc("IsResultSent") = DBNull.Value
                        End Try
                    End If
                    ' The last-row check is read before MoveNext, so the final visible row is
                    ' processed once and the loop then stops; MoveNext on the last row does not
                    ' move.
                    FromFirst = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    Index += 1
                End While

                ' For one license serial, rows addressed to the company's own RFC must also carry
                ' its legal name, compared with commas and periods removed. "Empresa, S.A." and
                ' "Empresa SA" both reduce to "Empresa SA" and pass; a different name makes the
                ' row invalid and not imported.
                If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0001" Then
                    Dim CMP As New CLS_CompaniaBAL
                    Dim Emisor As CLS_CompaniaInfo = CMP.GetCompaniaInfo

                    For Each Row As System.Data.DataRow In dtCFDIn.Rows
                        If Row("ReceptorRFC") = Emisor.Rfc Then
                            If Row("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") = Emisor.RazonSocial.Replace(",", "").Replace(".", "") Then
                            Else
                                If Row.Table.Columns.Contains("BasicContent") Then
                                    Row("BasicContent") = False
                                End If
                                Row("IsValid") = False
                                Row("ResultMessage") = "La Razon Social " + Row("ReceptorRazonSocial") + " es diferente a " + Emisor.RazonSocial
                                Row("Imported") = 0
                            End If
                        End If
                    Next
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                End If

                SplashScreenManager1.CloseWaitForm()
            End If
#End Region
        End If
    End Sub

    ''' <summary>
    ''' Imports each visible, non-group grid row in order. Validity is checked per row, valid rows
    ''' are imported through the BAL, and an optional send to another system (with cancellation
    ''' handling), an internal stored-procedure check and list assignment follow. Per-row failures
    ''' become the row's result message, and the loop always advances in Finally.
    ''' </summary>
    Private Sub Import()
        Dim FromFirst As Boolean = False
        XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

#Region " CFD Imports into ZalrevikCoreFoundation "
        If gGeneralConfig Is Nothing Then gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion

        Dim ChkBal As New CHK_NET.BusinessLayer.CLS_LicenseServiceProxy
        ChkBal.LicenseServiceActive()
        Dim ChkPrj As CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing

        ' With no project id, no connection string is built and EvreraConn stays empty. The
        ' sending branch below requires the same id.
        If gGeneralConfig.IdZalrevikProject > 0 Then
            ChkPrj = ChkBal.GetProject(gGeneralConfig.IdZalrevikProject)
        End If

        Dim ImpoBAL As New CLS_Interface2ZalrevikCore
        Dim EvreraConn As String = String.Empty
        If ChkPrj IsNot Nothing Then
            With ChkPrj
                EvreraConn = SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
            End With
        End If

#End Region
        Dim Index As Integer = 1
        ' The grid's source is cast to a DataView, and its Table is used for counting and for the
        ' refresh in Finally.
        Dim ValidatedView As DataView = CType(XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView)
        ' Counts valid rows in the whole table, ignoring the grid filter, as the caption's total.
        ' Index advances only for rows that pass IsValidForImport_MultiRFC, so the caption counts
        ' accepted documents.
        Dim UpDtcounterOriginal As Integer = ValidatedView.Table.Select("IsValid = True").Length
        SplashScreenManager1.ShowWaitForm()

        ' Supplier data is loaded once before the loop so each row's import can use it.
        ImportCFDBAL.LoadSupplierInfo()

        While Not FromFirst
            Dim drDoc As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
            ' A group row has no data row, so it is skipped.
            If drDoc Is Nothing Then
                FromFirst = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                Continue While
            End If
            SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Index, UpDtcounterOriginal))
            SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

            Dim CFDFileName As String = drDoc.Item("CFDFileName").ToString.Trim
            Dim VersionX As String = drDoc.Item("Version").ToString.Trim
            Dim NumDoc As Integer = 0

            Try

                ' LoadComprobante parses the file for its version, and the BAL decides whether
                ' this row may be imported. NumDoc is passed along with the row to that check.
                If ImportCFDBAL.IsValidForImport_MultiRFC(ImportCFDBAL.LoadComprobante(CFDFileName, VersionX), drDoc, NumDoc) Then
                    ' If the source file was moved or deleted, it is rewritten from the XML text
                    ' held in the row, UTF-8 encoded, so the import below can read it from disk.
                    If Not File.Exists(CFDFileName) Then
                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(CFDFileName, New System.Text.UTF8Encoding().GetBytes(drDoc.Item("CFDXMLString").ToString))
                    End If
                    If ImportCFDBAL.ImportCFD_MultiRFC(CFDFileName, VersionX, drDoc) Then
                        ' Records success on the row with the BAL's status code and message.
                        ImportCFDBAL.SetVerificationStatus(drDoc, CShort(7), True, "Documento importado correctamente")

                        'Si se encuentra configurado gGeneralConfig para enviar a CLS_Interface2ZalrevikCoreFoundation
                        If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                            Dim UUIDx As String = CType(drDoc.Item("UUID"), String)
                            Dim InvoiceDatex As Date = CType(drDoc.Item("InvoiceDate"), Date)

                            ' The direction selects the category name passed along with the UUID
                            ' and connection string; any other direction sends nothing.
                            Select Case m_CFDDirection
                                Case CLS_ComprobanteInfo.eCFDDirection.Output
                                    ImpoBAL.StartImportation(UUIDx, EvreraConn, "Clientes")
                                Case CLS_ComprobanteInfo.eCFDDirection.Input
                                    ImpoBAL.StartImportation(UUIDx, EvreraConn, "Proveedores")
                                Case CLS_ComprobanteInfo.eCFDDirection.Payroll
                                    ImpoBAL.StartImportation(UUIDx, EvreraConn, "Recibos de Nómina")
                            End Select

                            ' A result message containing *COMPROBANTE CANCELADO* in any letter
                            ' case starts the cancellation flow. The invoice is cancelled locally
                            ' first, and only if that reports success is the cancellation sent on
                            ' and the matching master record flagged.
                            If drDoc.Item("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                Dim CanceladasBAL As New CLS_Invoices()
                                CanceladasBAL.CancelarFacturaImportada(UUIDx, InvoiceDatex)
                                Dim SeCancelo As Boolean = CanceladasBAL.GetSeCancelo
                                If SeCancelo Then
                                    Dim bal As New CLS_Interface2ZalrevikCore()
                                    Dim xCoreBAL As New CLS_Interface2Zalrevik()
                                    Select Case m_CFDDirection
                                        Case CLS_ComprobanteInfo.eCFDDirection.Output
                                            xCoreBAL.StartCancelacion(UUIDx, EvreraConn, SplashScreenManager1, "Clientes", 1)
                                        Case CLS_ComprobanteInfo.eCFDDirection.Input
                                            xCoreBAL.StartCancelacion(UUIDx, EvreraConn, SplashScreenManager1, "Proveedores", 1)
                                        Case CLS_ComprobanteInfo.eCFDDirection.Payroll
                                            xCoreBAL.StartCancelacion(UUIDx, EvreraConn, SplashScreenManager1, "Recibos de Nómina", 1)
                                    End Select

                                    Dim gMaestraBAL As New CLS_gMaestraBAL
                                    Dim gMaestra As New CLS_gMaestraInfo
                                    ' Looks up the master record by the row's UUID in the database
                                    ' named by EvreraConn.
                                    gMaestra = gMaestraBAL.GetEntityObjectsByUUID(CStr(drDoc("UUID")), EvreraConn)

                                    If gMaestra IsNot Nothing AndAlso gMaestra.ID > 0 Then     ''Si existe el registro gMaestra
                                        gMaestra.Cancelado = True              'Setear el registro para que se haga show en Canceladas
                                        gMaestra.Informacion = "Cancelado"     'Setear el registro para que se no haga show en Validas
                                        gMaestraBAL.Save(gMaestra, Nothing, Nothing, EvreraConn)          ''Guardar los cambios
                                        ' Logs the cancelled document under Canceladas with a name
                                        ' built from series and folio, e.g. Serie "A" and Folio
                                        ' "15" give "A15.xml".
                                        CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", gMaestra.Serie, gMaestra.Folio), "", 0, "Válido", gMaestra.Origen, "")
                                    End If
                                End If
                            End If

                        End If

                    End If

                    ' ValInterna is a 1-based position in the ValInterna procedure list; "0",
                    ' "-1", empty or Nothing turn the check off.
                    If gGeneralConfig.ValInterna IsNot Nothing AndAlso gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then
                        Dim ProCedure As New List(Of CLS_ProceduresDbInfo)
                        Dim Ps As New CLS_ProceduresDbBAL
                        ProCedure = Ps.GetEntityLists("ValInterna")
                        Dim VariablesParams As New Hashtable()
                        Dim VariablesParamsResult As New Hashtable()
                        VariablesParams.Add("@NUMDOC", drDoc.Item("NUM_DOC"))
                        VariablesParamsResult.Add("@VAL", 0)
                        ' The procedure name is "usp_" plus the configured entry, e.g. ValInterna
                        ' "2" runs usp_ followed by the second list entry's Name. @NUMDOC is the
                        ' row's document number and @VAL receives the result.
                        SqlHelper.ExecuteStoredProcedure("usp_" & ProCedure.Item(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, VariablesParams, VariablesParamsResult, CONFIG.SystemConnectionString, 0)
                        ' A null @VAL is passed on as "0", together with the document number.
                        ImportCFDBAL.ValInterna(CStr(IIf(IsDBNull(VariablesParamsResult.Item("@VAL")), "0", VariablesParamsResult.Item("@VAL"))), CLng(drDoc.Item("NUM_DOC")))
                    End If

                    ' ListasRFC is late-bound; its items are joined with commas, e.g. 3 and 7
                    ' become "3,7". Errors while assigning the lists are discarded, so the row's
                    ' import result stands.
                    Dim ListasX As Object = ImportCFDBAL.ListasRFC(CStr(drDoc.Item("EmisorRFC")))

                    If ListasX IsNot Nothing AndAlso ListasX.Count > 0 Then

                        Dim sList As String = ""
                        For Each iX As Integer In ListasX
                            sList += IIf(sList.Length = 0, "", ",") + iX.ToString
                        Next
                        Try
                            ImportCFDBAL.UpdInLista(sList, CLng(drDoc.Item("NUM_DOC")))
                        Catch ex As Exception

                        End Try

                    End If

                    Index += 1
                End If

                Try
                    Dim Invoices As New CLS_Invoices()
                    ' Runs for every row that reaches this point, whether it was imported or not.
                    ' Errors are discarded so they cannot overwrite the row's import status.
                    Invoices.ValidarContraElSATSinMsj(CStr(drDoc("NUM_DOC")))
                Catch ex As Exception
                End Try

                ' For one license serial, the document's initial status is also set. Its errors
                ' are discarded the same way.
                If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0002" Then
                    Try
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL()
                        ComprobanteBAL.SetEstatusIni(Convert.ToInt32(drDoc("NUM_DOC")))
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Any exception in the steps above is stored on the row with the same status code,
                ' marked failed and prefixed "Importación:".
                ImportCFDBAL.SetVerificationStatus(drDoc, CShort(7), False, String.Format("Importación: {0}", ex.Message))
            Finally
                FromFirst = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                Application.DoEvents()
                ' Copies the first row of the view's table onto dtCFDIn rows whose Filename equals
                ' this row's CFDFileName string.
                RefreshdtCFDIn(ValidatedView.Table, CFDFileName)
            End Try
        End While

        SplashScreenManager1.CloseWaitForm()
    End Sub

    ''' <summary>
    ''' Finds dtCFDIn rows by the Filename column and hands them to the row-array overload. A
    ''' Nothing name becomes empty, and single quotes are doubled for the filter, e.g. O'Neil.xml
    ''' becomes Filename = 'O''Neil.xml'.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        If dtCFDInRows IsNot Nothing Then
            Dim drCFDIn() As DataRow = dtCFDIn.Select(String.Format("Filename = '{0}'", If(FileName, "").Replace("'", "''")))
            RefreshdtCFDIn(dtCFDInRows, drCFDIn)
        End If
    End Sub

    ''' <summary>
    ''' Copies the result fields from the first row of dtCFDInRows onto each target row.
    ''' CFDFileName, FileName, num_doc, CreationDate and CFDXMLString are left as they are. An empty
    ''' source table makes Rows(0) throw, and the caller's Catch handles it.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal drCFDIn() As DataRow)
        If dtCFDInRows IsNot Nothing Then
            For Each drDoc As DataRow In drCFDIn
                drDoc("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                drDoc("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                drDoc("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                drDoc("Folios") = dtCFDInRows.Rows(0)("Folios")
                drDoc("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                drDoc("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                drDoc("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                drDoc("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                drDoc("Version") = dtCFDInRows.Rows(0)("Version")
                drDoc("Imported") = dtCFDInRows.Rows(0)("Imported")
                drDoc("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                drDoc("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                drDoc("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                drDoc("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                drDoc("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                drDoc("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                drDoc("Serie") = dtCFDInRows.Rows(0)("Serie")
                drDoc("Folio") = dtCFDInRows.Rows(0)("Folio")
                drDoc("UUID") = dtCFDInRows.Rows(0)("UUID")
                drDoc("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                drDoc("Currency") = dtCFDInRows.Rows(0)("Currency")
                drDoc("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                drDoc("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                drDoc("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
            Next
        End If
    End Sub

    Private Function MessageBoxControler(ByVal MessageString As String) As String
        If Not m_AutoProcess Then
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a row for each *.xml file in the folder whose full path is not yet in dtCFDIn, so
    ''' loading the same folder twice adds no duplicates. Column lookup ignores case, so
    ''' "CfdFileName" resolves to the CFDFileName column. Any error, including an invalid folder, is
    ''' rethrown with a prefixed message, and the wait form is closed in Finally.
    ''' </summary>
    Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                Dim FilesToImportXML As String() = Directory.GetFiles(InputDirectory, "*.xml")
                If FilesToImportXML IsNot Nothing AndAlso FilesToImportXML.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim Index As Integer = 1
                    For Each CfdFileName As String In FilesToImportXML
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", Index, FilesToImportXML.Length))
                        SplashScreenManager1.SetWaitFormDescription(CfdFileName + "...")
                        Dim Filter As String = String.Format("{0}='{1}'", "CfdFileName", CfdFileName.Replace("'", "''"))
                        Dim DrSel() As DataRow = dtCFDIn.Select(Filter)
                        If DrSel IsNot Nothing AndAlso DrSel.Length = 0 Then
                            Dim FileInst As New FileInfo(CfdFileName)
                            If FileInst.Exists Then
                                Dim drDocs As DataRow = dtCFDIn.NewRow()
                                drDocs("CfdFileName") = CfdFileName
                                If dtCFDIn.Columns.Contains("FileName") Then ''If CfdFileName Includes the Filename on a coulmn
                                    drDocs("FileName") = FileInst.Name
                                End If
                                drDocs("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(FileInst.FullName, Nothing)
                                dtCFDIn.Rows.Add(drDocs)
                            End If
                        End If
                        Index += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception((Message))
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Function

    ''' <summary>
    ''' Copies FileName into TargetDirectory, creating the folder if needed and replacing an
    ''' existing copy. A missing source or empty target does nothing; errors are rethrown with a
    ''' prefixed message.
    ''' </summary>
    Public Sub CopyFileToDirectory(ByVal FileName As String, ByVal TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) And System.IO.File.Exists(FileName) Then
                Dim FileInst As New FileInfo(FileName)
                If Not Directory.Exists(TargetDirectory) Then
                    System.IO.Directory.CreateDirectory(TargetDirectory)
                End If
                Dim TargetFile As String = Path.Combine(TargetDirectory, FileInst.Name)
                ' The case-insensitive comparison skips copying a file onto itself, because
                ' deleting the target would otherwise delete the source.
                If String.Compare(FileName, TargetFile, True) <> 0 Then
                    ' File.Copy without the overwrite flag throws when the target exists, so an
                    ' old copy is deleted first.
                    If System.IO.File.Exists(TargetFile) Then System.IO.File.Delete(TargetFile)
                    System.IO.File.Copy(FileName, TargetFile)
                End If
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception((Message))
        End Try
    End Sub

End Class
