' Loads electronic invoice XML files (CFDI) into a session table, shows them in a grid, validates
' them, imports them, mails the results and saves the session. The table belongs to a
' CLS_ImportCFDBAL instance that InitData builds, and dtCFDIn is that same table, so rows added by
' the file and directory handlers are seen by the business layer and by the grid. Validation runs
' either through the business layer on the whole table or row by row through a web-service proxy.
' Import walks the grid row by row, and for each imported row it runs the Zalrevik export,
' cancellation and post-import checks. Event handlers share the inherited bEnableEvents flag as a
' guard against re-entry, and any handler that chains into Save and Finish through PerformClick
' sets the flag back to True around that call. In AutoProcess mode dialogs are suppressed, and
' Load can run the whole pipeline and close the form.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CFDI
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CFDI
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Public Class xFEC610015
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Check-mark selection attached to the grid view in Load. The delete handler reads it and
    ''' clears it in its Finally.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Replaced with a new instance on every InitData call (on Load and on each filter), so the
    ''' session table and the progress bindings are rebuilt each time.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' In this form it is used to mail results to suppliers. It is created once in Load.
    ''' </summary>
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' The same DataTable instance as ImportCFDBAL.ImportCFDXMLTable and the grid's data source.
    ''' InitData reassigns it, so any reference to an older table goes stale after a filter.
    ''' </summary>
    Private dtCFDIn As DataTable
    ''' <summary>
    ''' Set to True only after a successful save, and back to False only by EnableValidationButtons
    ''' when the grid has no rows. FormClosing reads it to decide whether to save.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Read only in the web-service branch of Validate. When it is True, each valid XML, and its
    ''' PDF if one exists, is copied into an FTP\&lt;EmisorRFC&gt; folder next to the source file.
    ''' </summary>
    Public ActivarFTP As Boolean = False
    ''' <summary>
    ''' Set to True only by the two forced handlers, each of which resets it in its Finally. Import
    ''' uses it to count and import every row regardless of IsValid, and passes it to
    ''' IsValidForImport.
    ''' </summary>
    Private Forzar As Boolean = False

    ''' <summary>
    ''' Used by InitData as the position in the direction combo and as the CLS_ImportCFDBAL
    ''' direction. Import uses it to pick the Zalrevik category, and it enables the supplier
    ''' response button only for Proveedores.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

    Private m_CFDImportStatus As eImportStatusCFD
    Property CFDImportStatus As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(ByVal value As eImportStatusCFD)
            m_CFDImportStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Suppresses dialogs throughout the form. Load also uses it to start processing on its own or
    ''' to close when the interface configuration is missing.
    ''' </summary>
    Private m_AutoProcess As Boolean = False
    Public Property AutoProcess As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(value As Boolean)
            m_AutoProcess = value
        End Set
    End Property

    ''' <summary>
    ''' When it is not empty, InitData loads files from this directory in place of
    ''' gGeneralConfig.ImportInputDirectory.
    ''' </summary>
    Private m_Path As String = ""
    Public Property Path As String
        Get
            Return m_Path
        End Get
        Set(value As String)
            m_Path = value
        End Set
    End Property

    Private m_Sucursal As Integer = 1
    Public Property Sucursal As Integer
        Get
            Return m_Sucursal
        End Get
        Set(value As Integer)
            m_Sucursal = value
        End Set
    End Property

#Region "      E v e n t o s"

    ''' <summary>
    ''' Runs only while unsaved rows are in the grid. If the table has pending changes, an
    ''' interactive user who answers No cancels the close, while Yes or auto mode saves. If the
    ''' table has no pending changes, the form saves without asking.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.SessionHasBeenSaved AndAlso XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            ' GetChanges returns Nothing when no row was added, modified or deleted since the last
            ' AcceptChanges, which is why the Nothing check comes first.
            Dim ChangedRows As DataTable = DirectCast(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges()
            If ChangedRows IsNot Nothing AndAlso ChangedRows.Rows.Count > 0 Then
                ' AndAlso short-circuits, so in auto mode the question is never shown and the
                ' branch falls through to saving.
                If Not m_AutoProcess AndAlso
                    MessageBox.Show($"La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {SaveAndFinishBarLargeButtonItem.Caption}. ¿Desea guardar la sesion y salir?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                Else
                    ' PerformClick only runs the save handler when bEnableEvents is True, so a
                    ' close that happens while another handler holds the guard skips the save.
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If
            Else
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If
        End If
    End Sub

    Private Sub xFEC610014_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart makes the body run only on the first Load, even if the event fires again.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                Try
                    ImportCFD = New CLS_ImportCFD
                    ' The interface configuration is loaded into a global before InitData. It can
                    ' be Nothing, which the auto-mode branch below checks.
                    MOD_General.gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL).LoadConfiguration
                    ' Enum.GetNames returns names in ascending order of value. SelectedIndex is
                    ' later passed to InitData as the status id, so each combo position lines up
                    ' with the enum value at that rank.
                    Dim CFDImportStatusNames As String() = System.Enum.GetNames(GetType(eImportStatusCFD))
                    For Each CFDImportStatusName As String In CFDImportStatusNames
                        Me.ComboBoxEditStatus.Properties.Items.Add(CFDImportStatusName)
                    Next
                    Me.ComboBoxEditStatus.SelectedIndex = 0
                    ' InitData builds ImportCFDBAL, binds the grid and, in its Finally, sets
                    ' bEnableEvents back to True. That is why the PerformClick on Start Process
                    ' below is not blocked by this handler's own guard.
                    InitData(ComboBoxEditStatus.SelectedIndex)
                    ' Created after InitData has bound the grid, so the selection works on the
                    ' view that shows the session rows.
                    TempGridCheckMarksSelection = New GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)
                    ' In auto mode the whole process starts only when the configuration exists and
                    ' AutoStart is set. If the configuration is missing, the form logs it and
                    ' closes. If AutoStart is off, it waits for the user.
                    If m_AutoProcess AndAlso Not gInterfaseBetaConfig Is Nothing Then
                        If gInterfaseBetaConfig.AutoStart Then
                            StartProcessBarLargeButtonItem.PerformClick()
                        End If
                    ElseIf m_AutoProcess Then
                        ' Without an interface configuration, auto mode cannot run unattended, so
                        ' it writes an error to the Application event log and closes.
                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("[Valida.NET: No se ha configurado [Interfaz Recepcion].]", "Minetra", EventLogEntryType.Error, "Application")
                        Me.Close()
                    End If
                Catch ex As Exception
                    MessageBox.Show($"xFEC610012.Load: {ex.Message}")
                Finally
                    Me.SetProgramMessage()
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub FileBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                ' Each selected path that still exists becomes a new row with its full path, its
                ' bare name (when the column exists) and its XML text.
                Dim vFiles As String() = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)

                For Each FileName In vFiles
                    If Not String.IsNullOrEmpty(FileName) Then
                        Dim vFileInfo As IO.FileInfo = New IO.FileInfo(FileName)
                        If vFileInfo.Exists Then
                            Dim dr As DataRow = dtCFDIn.NewRow
                            dr("CFDFileName") = FileName
                            If dtCFDIn.Columns.Contains("FileName") Then
                                dr("FileName") = vFileInfo.Name
                            End If
                            ' Storing the XML text in the row lets Import rewrite the file from it
                            ' if the file is gone when the import runs.
                            dr("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
                            dtCFDIn.Rows.Add(dr)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show($"SelectFileBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DirectoryBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Files are loaded only when a non-empty path comes back. LoadFilesFromDirectory
                ' skips paths that are already in the table.
                Dim strPath As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(strPath) Then LoadFilesFromDirectory(strPath)
            Catch ex As Exception
                MessageBox.Show($"DirectoryBarButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub StartProcessBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' This is the unattended pipeline. It needs a session table with rows and, unlike
                ' the Validate button, imports through the business layer's batch ImportCFDs and
                ' not through the form's row-by-row Import.
                If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then

                    SetProgramMessage("Validando los requerimientos del SAT...")
                    ' This calls the form's Validate method below, not Control.Validate, so SAT
                    ' validation runs before the import.
                    Validate()

                    SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs()


                    SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers(False)

                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator(False)

                    ' The save handler is guarded by bEnableEvents, so the flag is raised just for
                    ' the PerformClick and lowered again so that this handler's Finally stays the
                    ' one that restores it.
                    Me.bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    Me.bEnableEvents = False
                End If

                ' Closing on finish is checked even when there were no rows to process, so an auto
                ' start with an empty input folder still closes.
                If Not gInterfaseBetaConfig Is Nothing Then
                    If gInterfaseBetaConfig.CloseWhenFinish Then
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"StartProcessBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ValidateBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The Validate button runs validation, the form's own Import of valid rows and
                ' both mailings, then refreshes the buttons. It does not save, so the session
                ' stays unsaved until Save and Finish.
                If Not Me.dtCFDIn Is Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then

                    ' The progress control is centered before it is shown, because its position is
                    ' only recalculated on ResizeEnd.
                    RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()

                    SetProgramMessage("Intentando la importación de facturas...")
                    Import()

                    SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers(False)

                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator(False)

                    EnableValidationButtons()
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show($"ValForBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                Me.XtraProgressControl1.Visible = False
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ValForBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValForBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Forced validation with import. Forzar is raised before Validate and Import, so
                ' Import takes every row, valid or not. It then saves the session but sends no
                ' mail.
                If Not Me.dtCFDIn Is Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    Forzar = True
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()
                    SetProgramMessage("Intentando la importación de facturas...")
                    Import()

                    ' The guard is raised around PerformClick for the same reason as in Start
                    ' Process.
                    Me.bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    Me.bEnableEvents = False

                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show($"ValForBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                ' Resetting Forzar here keeps a later plain import from also importing invalid
                ' rows.
                Forzar = False
                Me.XtraProgressControl1.Visible = False
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ImportBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Imports only rows that pass validation, because Forzar is False here.
                If Not Me.dtCFDIn Is Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    SetProgramMessage("Importando documentos...")
                    Import()
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    If Not m_AutoProcess Then
                        MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                ' The check avoids calling CloseWaitForm when no wait form is open, for example
                ' when the table is empty or Import already closed it.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ForzarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ForzarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not Me.dtCFDIn Is Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    ' The view's DataSource is a DataView, and .Table reaches the whole underlying
                    ' table regardless of any grid filter.
                    Dim dvwModelo As DataView = CType(XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView)
                    ' For example, with 5 rows of which 2 are invalid, DrsCFD is 2 and Import then
                    ' runs over all 5 rows with Forzar set, not only the 2 failed ones.
                    Dim DrsCFD As Integer = dvwModelo.Table.Select("IsValid = False").Length
                    If DrsCFD > 0 Then
                        RelocateProgressControl()
                        Me.XtraProgressControl1.Visible = True
                        SetProgramMessage("Forzando Importacion de documentos con error...")
                        Me.Forzar = True
                        Import()

                        XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                        If Not m_AutoProcess Then
                            MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("No hay archivos con error a importar.")
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.Forzar = False
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SendResponseBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Supplier info is reloaded and the table is handed to Update before sending. The
                ' supplier mailing runs in interactive mode so its count is reported, while the
                ' administrator report runs silently.
                ImportCFDBAL.LoadSupplierInfo()
                ImportCFDBAL.Update()
                SendResponseToSuppliers(True)
                SendReportToAdministrator(False)
            Catch ex As Exception
                MessageBox.Show($"SendResponseBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Guardando y terminando esta sesion...")
                ' After a successful save, SessionHasBeenSaved stops FormClosing from saving
                ' again. If the save throws, the flag stays False.
                ImportCFDBAL.SaveAndFinishSesion()
                Me.SessionHasBeenSaved = True
                If Not m_AutoProcess Then
                    MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                ' DoEvents lets the refreshed grid repaint before the handler returns.
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show($"SaveAndFinishBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EliminarBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")
                Dim BALcfdInfo As New CLS_ImportCFD
                ' EditValue holds the item text added in Load, so comparing it with the enum's
                ' ToString matches only when the Invalidas entry is selected.
                If Not Me.dtCFDIn Is Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 AndAlso Me.ComboBoxEditStatus.EditValue = eImportStatusCFD.Invalidas.ToString Then
                    ' DeleteInvalidSelection reports how many were deleted. A result of 0 means
                    ' nothing was removed, and the user is advised to save the session first.
                    If BALcfdInfo.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show($"EliminarBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' The selection is cleared in Finally so that a failed delete does not leave rows
                ' checked for the next attempt.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ReportBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show($"ReportBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ProcessedPathButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only changes the text box. ImportCFDBAL keeps the path it was built with until
                ' InitData runs again, but the web-service validation reads this text directly.
                ProcessedPathButtonEdit.Text = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show($"ProcessedPathButtonEdit_ButtonClick: {ex.Message}")
            Finally
                Me.SetProgramMessage()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ValidateFilesGridView_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        ' InitData assigns a new data source on each call, so the buttons are re-evaluated each
        ' time the session table changes.
        EnableValidationButtons()
    End Sub

    Private Sub xFEC610014_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        RelocateProgressControl()
    End Sub

    Private Sub SimpleButtonFiltrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        ' Filtering rebuilds the whole session for the chosen status through InitData. Delete is
        ' enabled only for statuses other than the first.
        InitData(ComboBoxEditStatus.SelectedIndex)
        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub


    Private Sub PrintValidationBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                XtraImportCFDGrid1.PrintRowValidation()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage()
                ' This handler never sets the wait cursor, but it still restores the default
                ' cursor like the others.
                Me.Cursor = Cursors.Default()
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region " M e t o d o s   P r i v a d o s "

    Private Sub EnableValidationButtons()
        ' Every button is first enabled by row count. Import and Send Response are then narrowed
        ' by the table contents when the business layer exists.
        ValidateBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ImportBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SendResponseBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ReportBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SaveAndFinishBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ValForBarButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing Then

            ' In DataTable expressions a comparison with a null value is false, so rows whose
            ' IsValid is still null (not validated yet) are left out. For example, 3 freshly
            ' loaded, unvalidated rows leave Import disabled.
            Dim ValidDataRows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = Not ValidDataRows Is Nothing AndAlso ValidDataRows.Length > 0
            Dim ImportedDataRows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            ' Supplier responses apply only to the Proveedores direction and need at least one row
            ' whose Imported status has been set.
            SendResponseBarLargeButtonItem.Enabled = Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Proveedores AndAlso Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0
        End If
        If Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            ' An empty grid clears the saved flag, so the next session starts as unsaved.
            Me.SessionHasBeenSaved = False
        End If
    End Sub

    Private Sub SendResponseToSuppliers(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            ' Rows with a non-null Imported value count as processed. Any such row means the mail
            ' is sent without asking.
            Dim ImportedDataRows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim AlwaysSend As Boolean = False
            If Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0 Then
                AlwaysSend = True
            Else
                If Not m_AutoProcess Then
                    ' When nothing was processed, only an interactive user can still choose to
                    ' send. In auto mode nothing is sent.
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        AlwaysSend = True
                    End If
                End If
            End If
            If ((Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0) OrElse AlwaysSend) Then
                ' InteractiveMode only controls whether the count of sent mails is reported. The
                ' grid is refreshed either way, because the send updates the rows.
                Dim CountSendedEmails As Integer = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CountSendedEmails > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show($"{CountSendedEmails} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' In auto mode, errors here are written to the event log instead of a message.
            If Not m_AutoProcess Then
                MessageBox.Show($"SendResponseToSuppliers: {ex.Message}")
            Else
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog($"[Valida.NET: {ex.Message}]", "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    Private Sub SendReportToAdministrator(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            ' Uses the same rule as the supplier mailing: any row with a set Imported status sends
            ' without asking, and otherwise only an interactive user can choose to send.
            Dim ImportedDataRows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim AlwaysSend As Boolean = False
            If Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0 Then
                AlwaysSend = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        AlwaysSend = True
                    End If
                End If

            End If
            If ((Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0) OrElse AlwaysSend) Then
                ' The recipient comes from the interface configuration that Load placed in
                ' gInterfaseBetaConfig.
                Dim CountSendedEmails As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CountSendedEmails > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show($"{CountSendedEmails} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Failures are reported in a dialog or in the event log and are not rethrown, so the
            ' calling handler continues.
            If Not m_AutoProcess Then
                MessageBox.Show($"SendReportToAdministrator: {ex.Message}")
            Else
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog($"[Valida.NET: {ex.Message}]", "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub


    Public Sub RelocateProgressControl()
        ' Centers a control taken to be about 60 by 60 pixels, and does nothing when either form
        ' dimension is 60 or less.
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            Dim pntProgressControl As New Point()
            ' "/" yields a Double that is rounded on assignment. For example, a width of 800 gives
            ' X = 370 and a height of 600 gives Y = 270, while a width of 801 gives 370.5, which
            ' rounds to 370.
            pntProgressControl.X = Me.Width / 2 - 30
            pntProgressControl.Y = Me.Height / 2 - 30
            XtraProgressControl1.Location = pntProgressControl
        End If
    End Sub

#End Region

#Region " M e t o d o s   P u b l i c o s "

    Public Sub InitData(ByVal Id As Integer)
        Try
            ' This first call sees the previous ImportCFDBAL (or none on first load). The grid's
            ' DataSourceChanged event re-evaluates the buttons after the new table is bound.
            EnableValidationButtons()
            Dim CFDDirectionNames As String() = System.Enum.GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            Me.ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each CFDDirectionName As String In CFDDirectionNames
                Me.ImportDirectionComboBoxEdit.Properties.Items.Add(CFDDirectionName)
            Next
            ' The direction enum's value is used directly as the combo position, which matches the
            ' order GetNames produced just above.
            Me.ImportDirectionComboBoxEdit.SelectedIndex = CFDDirection
            SetProgramMessage("Se carga la configuración general...")
            ' The general configuration is loaded once and then reused by Validate and Import.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()).LoadGeneralConfiguracion
            End If
            Me.ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory
            SetProgramMessage("Cargando variables globales...")
            ' A new business object, and therefore a new session table, is created for the
            ' direction, the processed-files folder and the status id.
            ImportCFDBAL = New CLS_ImportCFDBAL(CFDDirection, ProcessedPathButtonEdit.Text, Id)
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn
            ' IIf evaluates both arguments, which is harmless here because both are plain strings.
            ' For example, with Path empty the configured ImportInputDirectory is used. A folder
            ' that does not exist is skipped without an error.
            If IO.Directory.Exists(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory)) Then
                ImportCFDBAL.LoadFilesFromDirectory(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory))
            End If
            ' Clearing first is required because InitData runs again on every filter, and binding
            ' the same property twice throws an ArgumentException.
            XtraProgressControl1.DataBindings.Clear()
            ' The progress control follows the Maximum, Minimum and Value columns of the new
            ' ProgressTable that the business layer updates.
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            MessageBox.Show($"xFEC610012.InitData: {ex.Message}")
        Finally
            SetProgramMessage()
            ' The Finally raises bEnableEvents even when InitData is called from inside a guarded
            ' handler such as Load.
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub Validate()
        'validamos las facturas
        If gGeneralConfig Is Nothing Then
            gGeneralConfig = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()).LoadGeneralConfiguracion
        End If
        ' Without web-service validation, the business layer validates the whole table itself,
        ' honoring the SAT-only setting.
        If gGeneralConfig.ValidateXMLforWebService = False Then
            ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
        Else
            'WebService
            Dim TempValidatedFilesGridView As DataTable
            ' An empty grid skips web-service validation entirely and never opens a wait form.
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                Dim ProyService As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy
                ProyService.ActiveService = ProyService.FacturakServiceActive()
                ' The loop walks the grid by moving focus, so rows follow the grid's visible order
                ' and filter, not the table's order.
                XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
                SplashScreenManager1.ShowWaitForm()
                Try
                ' RowIndex feeds the caption. For example, a grid of 4 rows shows "Validando
                ' factura 1 de 4" through "4 de 4".
                Dim IsLastRow As Boolean = False
                Dim RowIndex As Integer = 1
                While (Not IsLastRow)
                    Dim dr As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                    ' Rows that do not belong to dtCFDIn, including a focus with no data row, are
                    ' skipped, but the loop still advances.
                    If Not dr Is Nothing AndAlso Not dr.Table Is Nothing AndAlso dr.Table Is dtCFDIn Then
                        'si no es parte del datasource vete a la siguiente
                        SplashScreenManager1.SetWaitFormCaption($"Validando factura {RowIndex} de {XtraImportCFDGrid1.ValidateFilesGridView.RowCount}")
                        SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                        ' Clone copies only the schema, so each service call receives a one-row
                        ' table holding just this document.
                        Dim dt As DataTable = dtCFDIn.Clone
                        Dim drNew As DataRow = dt.NewRow
                        drNew("num_doc") = dr("num_doc")
                        drNew("CreationDate") = dr("CreationDate")
                        drNew("CFDFileName") = dr("CFDFileName")
                        drNew("FileName") = dr("FileName")
                        drNew("CFDStruct") = dr("CFDStruct")
                        drNew("OriginalString") = dr("OriginalString")
                        drNew("Certificate") = dr("Certificate")
                        drNew("Folios") = dr("Folios")
                        drNew("DigitalSeal") = dr("DigitalSeal")
                        drNew("BasicContent") = dr("BasicContent")
                        drNew("IsValid") = dr("IsValid")
                        drNew("ResultMessage") = dr("ResultMessage")
                        drNew("Version") = dr("Version")
                        drNew("Imported") = dr("Imported")
                        drNew("InvoiceDate") = dr("InvoiceDate")
                        drNew("EmisorRFC") = dr("EmisorRFC")
                        drNew("EmisorRazonSocial") = dr("EmisorRazonSocial")
                        drNew("EmisorEmail") = dr("EmisorEmail")
                        drNew("ReceptorRFC") = dr("ReceptorRFC")
                        drNew("ReceptorRazonSocial") = dr("ReceptorRazonSocial")
                        drNew("Serie") = dr("Serie")
                        drNew("Folio") = dr("Folio")
                        drNew("UUID") = dr("UUID")
                        drNew("TotalAmount") = dr("TotalAmount")
                        drNew("Currency") = dr("Currency")
                        drNew("IsResultSent") = dr("IsResultSent")
                        drNew("IsActive") = dr("IsActive")
                        drNew("CFDDirection") = dr("CFDDirection")
                        drNew("CFDXMLString") = dr("CFDXMLString")
                        dt.Rows.Add(drNew)

                        Try


                            If gGeneralConfig.ValidarSoloEnSAT Then
                                ' ValidarSoloEnSAT chooses between the SAT-only service call and
                                ' the detailed one. Both receive the selected direction, the
                                ' processed path and the status index.
                                TempValidatedFilesGridView = ProyService.ValidateSATRequirementsWebService(Me.ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, Me.ComboBoxEditStatus.SelectedIndex, dt)
                            Else
                                TempValidatedFilesGridView = ProyService.ValidateSATRequirementsDetallado(Me.ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, Me.ComboBoxEditStatus.SelectedIndex, dt)
                            End If
                            ' The first row of the service result is copied back into every
                            ' session row whose file name matches, so files with the same name in
                            ' different folders all receive this result.
                            RefreshdtCFDIn(TempValidatedFilesGridView, drNew("FileName"))
                            Dim PDFFileName As String = ""
                            If gGeneralConfig.IsPDFRequired Then
                                ' The PDF must sit in the XML's folder with the same base name.
                                ' For example, C:\in\A1.xml requires C:\in\A1.pdf.
                                PDFFileName = $"{IO.Path.Combine(IO.Path.GetDirectoryName(drNew("CFDFileName")), IO.Path.GetFileNameWithoutExtension(drNew("CFDFileName")))}.pdf"
                                If Not IO.File.Exists(PDFFileName) Then
                                    ' This runs after RefreshdtCFDIn on purpose. Doing it earlier
                                    ' would let the service result overwrite the missing-PDF
                                    ' verdict.
                                    dr("IsValid") = False
                                    dr("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                                End If
                            End If

                            ' Revalidation resets the row to pending and clears IsResultSent, so
                            ' the row can be imported and reported again.
                            dr("Imported") = CInt(eImportStatusCFD.Pendientes)
                            dr("IsResultSent") = DBNull.Value
                            ' PDFFileName stays empty when no PDF is required, and File.Exists
                            ' returns False for it, so in that case only the XML is copied.
                            If CBool(dr("IsValid")) AndAlso ActivarFTP Then
                                Dim FileName As String = dr("CFDFileName")
                                Dim FolderName As String = IO.Path.Combine(IO.Path.GetDirectoryName(dr("CFDFileName")), "FTP", dr("EmisorRFC"))
                                CopyFileToDirectory(FileName, FolderName)
                                If IO.File.Exists(PDFFileName) Then
                                    ' The whole path is upper-cased before the extension is
                                    ' swapped. For example, c:\in\a1.xml becomes C:\IN\A1.PDF, so
                                    ' the copy in the FTP folder is named A1.PDF.
                                    FileName = FileName.ToUpper.Replace(".XML", ".PDF")
                                    CopyFileToDirectory(FileName, FolderName)
                                End If
                            End If
                            Application.DoEvents()
                            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                        Catch ex As Exception
                            ' A failure on one row is recorded on that row as invalid and pending,
                            ' and the loop moves on to the next row.
                            dr("IsValid") = False
                            dr("ResultMessage") = ex.Message
                            dr("Imported") = CInt(eImportStatusCFD.Pendientes)
                            dr("IsResultSent") = DBNull.Value
                        End Try

                    End If
                    ' IsLastVisibleRow is read before MoveNext, so the last row is processed
                    ' exactly once and the loop then stops.
                    IsLastRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    RowIndex = RowIndex + 1
                End While

                ' A specific license serial turns on an extra check over every row in the table:
                ' when the receiver RFC equals the company's RFC, the receiver name must match the
                ' company name once commas and periods are removed.
                If LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "SIT9-3012-1K30-0001" Then
                    Dim CompaniaBAL As New CLS_CompaniaBAL
                    Dim ComInfo As CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()

                    For Each DataRowView As DataRow In dtCFDIn.Rows
                        ' For example, "ACME, S.A." and "ACME S.A" both reduce to "ACME SA" and
                        ' pass. A row whose name differs is marked invalid and pending, with a
                        ' message naming both values.
                        If DataRowView("ReceptorRFC") = ComInfo.Rfc _
                        AndAlso DataRowView("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") <> ComInfo.RazonSocial.Replace(",", "").Replace(".", "") Then
                            If DataRowView.Table.Columns.Contains("BasicContent") Then
                                DataRowView("BasicContent") = False
                            End If
                            DataRowView("IsValid") = False
                            DataRowView("ResultMessage") = "La Razon Social " + DataRowView("ReceptorRazonSocial") + " es diferente a " + ComInfo.RazonSocial
                            DataRowView("Imported") = CInt(eImportStatusCFD.Pendientes)
                        End If
                    Next
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                End If


                Finally
                ' The wait form is closed even when the loop throws, and the exception then
                ' reaches the calling handler.
                SplashScreenManager1.CloseWaitForm()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the grid from its first row and imports each row that is valid, or every row when
    ''' Forzar is set. For each imported row it then runs the Zalrevik export, the internal check,
    ''' the restrictive lists, the SAT check and the initial status.
    ''' </summary>
    Private Sub Import()
        Try
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()).LoadGeneralConfiguracion
            End If
            ' The project comes from the license service only when IdZalrevikProject is greater
            ' than 0. Otherwise ChkProject stays Nothing.
            Dim ChkProxy As New CLS_LicenseServiceProxy
            ChkProxy.LicenseServiceActive()
            Dim ChkProject As CLS_ProjectInfo = Nothing
            If gGeneralConfig.IdZalrevikProject > 0 Then
                ChkProject = ChkProxy.GetProject(gGeneralConfig.IdZalrevikProject)
            End If
            Dim Itf2zalrevikInvoice As CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
            Dim ConnectionString As String = String.Empty
            ' ConnectionString stays empty when no Zalrevik project is configured
            ' (IdZalrevikProject of 0 or less).
            With ChkProject
                If Not ChkProject Is Nothing Then
                    ConnectionString = SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                End If
            End With
            Dim IsLastRow As Boolean = False
            Dim RowIndex As Integer = 1
            ' Counts run on the whole underlying table, not on the filtered view.
            Dim dvwModelo As DataView = CType(XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView)
            ' For example, with 10 rows of which 7 are valid the caption reads "de 7", and with
            ' Forzar set it reads "de 10".
            Dim CountToImportRows As Integer = 0
            If Forzar Then
                CountToImportRows = dvwModelo.Table.Rows.Count
            Else
                CountToImportRows = dvwModelo.Table.Select("IsValid = True").Length
            End If

            SplashScreenManager1.ShowWaitForm()
            ' Supplier information is loaded once, before the loop, for use by the per-row import
            ' calls.
            ImportCFDBAL.LoadSupplierInfo()
            While (Not IsLastRow)
                Dim dr As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow()
                SplashScreenManager1.SetWaitFormCaption($"Importando factura {RowIndex} de {CountToImportRows}")
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                ' The path and version are read before the Try, so the Finally can refresh by file
                ' name even when the row fails.
                Dim CFDFileName As String = dr.Item("CFDFileName").ToString.Trim
                Dim CFDVersion As String = dr.Item("Version").ToString.Trim
                Dim NumDoc As Integer = 0
                Try
                    ' IsValidForImport loads the comprobante from the file. If loading fails, the
                    ' exception reaches the row's Catch and the row is marked as a failed import.
                    Dim IsValid As Boolean = ImportCFDBAL.IsValidForImport(ImportCFDBAL.LoadComprobante(CFDFileName, CFDVersion), dr, NumDoc, Forzar, False, Nothing)
                    If IsValid Or Forzar Then
                        ' Errors in the import, Zalrevik export and cancellation steps are
                        ' passed to the row's outer handler, and the later per-row steps are skipped.
                        Try


                            ' If the XML file has disappeared since loading, it is recreated from
                            ' the stored text as UTF-8 bytes, so ImportCFD can read it.
                            If Not System.IO.File.Exists(CFDFileName) Then
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(CFDFileName, New System.Text.UTF8Encoding().GetBytes(dr.Item("CFDXMLString").ToString))
                            End If
                            ' Only a True result marks the row as imported and starts the Zalrevik
                            ' export. A False result leaves the status unchanged, but the checks
                            ' below still run.
                            If ImportCFDBAL.ImportCFD(CFDFileName, CFDVersion, dr, "1", False, Nothing) Then
                                ImportCFDBAL.SetVerificationStatus(dr, eImportStatusCFD.Importadas, True, "Documento importado correctamente")
                                'Pues ya que está hechito se manda a Zalrevik

                                If Not gGeneralConfig Is Nothing Then
                                    If gGeneralConfig.IdZalrevikProject > 0 Then
                                        If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                            ' The UUID serves as the invoice number in Zalrevik,
                                            ' and the invoice date is used for the cancellation
                                            ' call.
                                            Dim invoiceNumber As String = dr.Item("UUID")
                                            Dim invoiceDate As Date = dr.Item("InvoiceDate")
                                            ' Each direction maps to a Zalrevik category name. Any
                                            ' other direction sends nothing.
                                            Select Case m_CFDDirection
                                                Case CLS_ComprobanteInfo.eCFDDirection.Clientes
                                                    Itf2zalrevikInvoice.StartImportation(invoiceNumber, ConnectionString, "Clientes")
                                                Case CLS_ComprobanteInfo.eCFDDirection.Proveedores
                                                    Itf2zalrevikInvoice.StartImportation(invoiceNumber, ConnectionString, "Proveedores")
                                                Case CLS_ComprobanteInfo.eCFDDirection.Nominas
                                                    Itf2zalrevikInvoice.StartImportation(invoiceNumber, ConnectionString, "Recibos de Nómina")

                                            End Select
                                            '#######################################################
                                            '##################CANCELACIONES########################
                                            '#######################################################
                                            If dr.Item("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                                Dim Cancel As New CLS_Invoices
                                                Cancel.CancelarFacturaImportada(invoiceNumber, invoiceDate)
                                                ' Zalrevik is marked only when the local
                                                ' cancellation succeeded. The stored record is then
                                                ' looked up by UUID, and an ID greater than 0 means
                                                ' it exists.
                                                If Cancel.GetSeCancelo() Then
                                                    ' MARCA LA FACTURA PARA CANCELAR
                                                    Dim Itf2Cancelar As CLS_IoXMLBAL.CLS_Interface2ZalrevikCore = New CLS_IoXMLBAL.CLS_Interface2ZalrevikCore()
                                                    Dim Cancelar As New CLS_Interface2Zalrevik
                                                    Select Case m_CFDDirection
                                                        Case CLS_ComprobanteInfo.eCFDDirection.Clientes
                                                            Cancelar.StartCancelacion(invoiceNumber, ConnectionString, SplashScreenManager1, "Clientes", 1)
                                                        Case CLS_ComprobanteInfo.eCFDDirection.Proveedores
                                                            Cancelar.StartCancelacion(invoiceNumber, ConnectionString, SplashScreenManager1, "Proveedores", 1)
                                                        Case CLS_ComprobanteInfo.eCFDDirection.Nominas
                                                            Cancelar.StartCancelacion(invoiceNumber, ConnectionString, SplashScreenManager1, "Recibos de Nómina", 1)

                                                    End Select

                                                    Dim info As New CLS_gMaestraBAL()
                                                    Dim iInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo
                                                    iInfo = info.GetEntityObjectsByUUID(dr("UUID"), ConnectionString)

                                                    If Not iInfo Is Nothing AndAlso iInfo.ID > 0 Then
                                                        iInfo.Cancelado = True
                                                        iInfo.Informacion = "Cancelado"
                                                        ' The record is saved as cancelled through the
                                                        ' project connection, and a "Canceladas" log entry
                                                        ' named from its serie and folio is pushed.
                                                        info.Save(iInfo, Nothing, Nothing, ConnectionString)
                                                        'Pasa a las canceladas
                                                        CLS_BitacoraBAL.PushBitacora("Canceladas", $"{iInfo.Serie}{iInfo.Folio}.xml", "", 0, "Válido", iInfo.Origen, "")
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            Throw
                        End Try


                        '********************************************
                        'SECCION VALIDACION INTERNA **************************
                        '********************************************
                        Try
                            ' ValInterna is a 1-based position in the "ValInterna" procedure list.
                            ' The values Nothing, "", "0" and "-1" disable the check. For example,
                            ' "2" runs "usp_" plus the name of the second entry.
                            If Not gGeneralConfig.ValInterna Is Nothing AndAlso gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then
                                Dim ListaProcedimientos As New List(Of CLS_ProceduresDbInfo)
                                Dim bwr As New CLS_ProceduresDbBAL
                                ListaProcedimientos = bwr.GetEntityLists("ValInterna")

                                Dim pProcedureDB As New Hashtable
                                Dim rValofProcedureDB As New Hashtable

                                pProcedureDB.Add("@NUMDOC", dr("NUM_DOC"))
                                ' The output @VAL starts at 0, and a DBNull result is passed on as
                                ' "0". Failures of this step are ignored, so the row keeps its
                                ' import status.
                                rValofProcedureDB.Add("@VAL", 0)
                                SqlHelper.ExecuteStoredProcedure("usp_" & ListaProcedimientos(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, pProcedureDB, rValofProcedureDB, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 0)

                                ImportCFDBAL.ValInterna(IIf(IsDBNull(rValofProcedureDB.Item("@VAL")), "0", rValofProcedureDB.Item("@VAL")), CLng(dr("NUM_DOC")))

                            End If
                        Catch ex As Exception
                        End Try

                        '****************************************************
                        'FIN SECCION VALIDACION INTERNA **************************
                        '****************************************************
                        '********************************************
                        'SECCION VALIDACION LISTAS RESTRICTIVAS **************************
                        '********************************************


                        Try
                            ' The RFC lists come back as an Object and are read late-bound,
                            ' through Count and enumeration as integers.
                            Dim ListasRfcObij As Object = ImportCFDBAL.ListasRFC(dr("EmisorRFC"))

                            If Not ListasRfcObij Is Nothing AndAlso ListasRfcObij.Count > 0 Then

                                Dim ListasRest As String = ""

                                For Each indice As Integer In ListasRfcObij
                                    ' The indices are joined with commas and no leading separator.
                                    ' For example, {3, 7} becomes "3,7".
                                    ListasRest += IIf(ListasRest.Length = 0, "", ",") + indice.ToString
                                Next
                                Try
                                    ImportCFDBAL.UpdInLista(ListasRest, CLng(dr("NUM_DOC")))
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex As Exception

                        End Try


                        '****************************************************
                        'FIN SECCION VALIDACION LISTAS RESTRICTIVAS**************************
                        '****************************************************

                        '****************************************************
                        'VALIDACION CONTRA EL SAT**************************
                        '****************************************************
                        Try
                            Dim Facts As New CLS_Invoices
                            ' The per-document SAT check runs on NUM_DOC. Its failures are
                            ' ignored, so they never change the row's import status.
                            Facts.ValidarContraElSATSinMsj(CStr(dr("NUM_DOC")))
                        Catch ex As Exception
                        End Try

                        '****************************************************
                        'FIN VALIDACION CONTRA EL SAT**************************
                        '****************************************************


                        '****************************************************
                        'ESTADO INICIAL**************************
                        '****************************************************

                        Try
                            Dim o As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                            ' Sets the document's initial status. A failure is ignored, and the
                            ' loop goes on to the next row.
                            o.SetEstatusIni(Convert.ToInt32(dr("NUM_DOC")))
                        Catch ex As Exception
                        End Try

                        '****************************************************
                        'FIN ESTADO INICIAL**************************
                        '****************************************************

                        RowIndex = RowIndex + 1
                    End If
                Catch ex As Exception
                    ' The row keeps the Importadas status with a failed flag, and the message is
                    ' prefixed so that import errors stand apart from validation errors.
                    ImportCFDBAL.SetVerificationStatus(dr, eImportStatusCFD.Importadas, False, $"Importación: {ex.Message}")
                Finally
                    ' The Finally runs for every row, including skipped and failed ones, so focus
                    ' always advances and the loop ends after the last visible row.
                    IsLastRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    Application.DoEvents()
                    RefreshdtCFDIn(dvwModelo.Table, CFDFileName)
                End Try
            End While
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Throw
        End Try
        ' Closed in its own Try, so a failure here never escapes Import. On an earlier exception
        ' the wait form is closed in the Catch above before it is rethrown.
        Try
            SplashScreenManager1.CloseWaitForm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        ' A Nothing result table leaves the session unchanged. Otherwise the first row of the
        ' result is copied into every match, so a result table with no rows throws as soon as a
        ' match is found.
        If Not dtCFDInRows Is Nothing Then
            ' Quotes are doubled to escape them in the filter. For example, O'Brien.xml becomes
            ' 'O''Brien.xml'. The column name resolves without regard to case, so Filename finds
            ' the FileName column.
            For Each DataRowView As DataRow In dtCFDIn.Select($"Filename = '{Replace(FileName, "'", "''")}'")
                ' The identity columns (num_doc, CreationDate, CFDFileName, FileName) and
                ' CFDXMLString are not copied, so each matched row keeps its own file and XML.
                DataRowView("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                DataRowView("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                DataRowView("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                DataRowView("Folios") = dtCFDInRows.Rows(0)("Folios")
                DataRowView("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                DataRowView("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                DataRowView("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                DataRowView("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                DataRowView("Version") = dtCFDInRows.Rows(0)("Version")
                DataRowView("Imported") = dtCFDInRows.Rows(0)("Imported")
                DataRowView("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                DataRowView("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                DataRowView("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                DataRowView("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                DataRowView("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                DataRowView("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                DataRowView("Serie") = dtCFDInRows.Rows(0)("Serie")
                DataRowView("Folio") = dtCFDInRows.Rows(0)("Folio")
                DataRowView("UUID") = dtCFDInRows.Rows(0)("UUID")
                DataRowView("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                DataRowView("Currency") = dtCFDInRows.Rows(0)("Currency")
                DataRowView("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                DataRowView("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                DataRowView("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
            Next
        End If
    End Sub

    Private Function MessageBoxControler(ByVal MessageString As String) As String
        MessageBoxControler = Nothing
        If Not m_AutoProcess Then
        End If
    End Function

    Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        Try
            ' A missing or empty directory throws. The exception is rewrapped below with this
            ' method's prefix, and the Finally closes any wait form.
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso IO.Directory.Exists(InputDirectory) Then
                ' Only files directly in the folder are taken, not files in subfolders.
                Dim FilesName As String() = IO.Directory.GetFiles(InputDirectory, "*.xml")
                If Not FilesName Is Nothing AndAlso FilesName.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim position As Integer = 1
                    For Each FileName As String In FilesName
                        SplashScreenManager1.SetWaitFormCaption($"Cargando archivo {position} de {FilesName.Length}...")
                        SplashScreenManager1.SetWaitFormDescription($"{FileName}...")
                        ' Rows are matched on the full path, so loading the same folder again adds
                        ' only files that are new.
                        Dim dvFilter As String = $"{"CfdFileName"}='{Replace(FileName, "'", "''")}'"
                        Dim drs As DataRow() = dtCFDIn.Select(dvFilter)
                        If Not drs Is Nothing AndAlso drs.Length = 0 Then
                            Dim vFileInfo As IO.FileInfo = New IO.FileInfo(FileName)
                            If vFileInfo.Exists Then
                                Dim dr As DataRow = dtCFDIn.NewRow()
                                dr("CfdFileName") = FileName
                                If dtCFDIn.Columns.Contains("FileName") Then
                                    dr("FileName") = vFileInfo.Name
                                End If
                                ' The XML text is stored with the row for the same reason as in
                                ' the single-file handler.
                                dr("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(vFileInfo.FullName, Nothing)
                                dtCFDIn.Rows.Add(dr)
                            End If
                        End If
                        position += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim Message As String = $"CLS_ImportCFDBAL.LoadFilesFromDirectory: {ex.Message}"
            Console.WriteLine(Message)
            ' The original exception is replaced by a new one carrying the prefixed message, so
            ' callers see only the message text.
            Throw New Exception(Message)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

    Public Sub CopyFileToDirectory(ByVal FileName As String, ByVal TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) And IO.File.Exists(FileName) Then
                Dim vFileInfo As IO.FileInfo = New IO.FileInfo(FileName)
                If Not IO.Directory.Exists(TargetDirectory) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If
                ' The file keeps its name in the target folder. The folder is created first if it
                ' does not exist.
                Dim TargetFileName As String = IO.Path.Combine(TargetDirectory, vFileInfo.Name)
                ' When source and target are the same path, ignoring case, nothing happens, which
                ' prevents the delete below from removing the source itself.
                If String.Compare(FileName, TargetFileName, True) <> 0 Then
                    If IO.File.Exists(TargetFileName) Then
                        ' File.Copy without overwrite throws when the target exists, so any
                        ' existing copy is deleted first.
                        IO.File.Delete(TargetFileName)
                    End If
                    IO.File.Copy(FileName, TargetFileName)
                End If
            End If
        Catch ex As Exception
            Dim Message As String = $"CLS_ImportCFDBAL.CopyFileToDirectory: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    Private Sub EviaAcuseAProveedores()
        Try
            SetProgramMessage("Enviando acuse a proveedores...")
            Dim ImportedDataRows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim AlwaysSend As Boolean = False
            If Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0 Then
                AlwaysSend = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        AlwaysSend = True
                    End If
                End If
            End If
            If ((Not ImportedDataRows Is Nothing AndAlso ImportedDataRows.Length > 0) OrElse AlwaysSend) Then
                Dim CountSendedEmails As Integer = ImportCFDBAL.EnviaAcuseAProveedores()
            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
