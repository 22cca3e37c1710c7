' Runs a session, interactive or unattended, that loads CFD XML files into a DataTable bound to a
' grid, validates them locally or through a web service, imports them, mails results to suppliers
' and an administrator, and saves the session. InitData builds a CLS_ImportCFDBAL for the chosen
' direction, processed path and status filter. Its ImportCFDXMLTable becomes dtCFDIn and the
' grid's data source, so every handler reads and writes that one table. Toolbar handlers share the
' global bEnableEvents flag as a reentrancy guard: each clears it, does its work, and restores it
' in Finally. With AutoProcess set, Load can click the start button, which validates, imports,
' sends and saves in sequence with message boxes suppressed.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.LookAndFeel
Imports CFDLib.CFDTypes.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Public Class xFEC610013

#Region "Variables"

    ''' <summary>
    ''' Checkmark selection read by the delete handler to choose which invalid rows to remove; it is
    ''' cleared after every delete attempt.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Business object rebuilt by each InitData call for the current status filter; its
    ''' ImportCFDXMLTable is the same object as dtCFDIn.
    ''' </summary>
    Private ImportCFDBAL As BusinessLayer.Interfaces.CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once in Load; its SendResultsToSuppliers is the path used for supplier mail.
    ''' </summary>
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' Grid data source shared by file loading, validation and refresh; rows are matched by
    ''' CFDFileName when loading and by FileName when refreshing after validation.
    ''' </summary>
    Private dtCFDIn As DataTable
    ''' <summary>
    ''' Set after a successful save so FormClosing does not save again; EnableValidationButtons
    ''' resets it to False whenever the grid becomes empty.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Backing field for CFDDirection; its integer value is also used as the direction combo's
    ''' selected index.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Private m_CFDImportStatus As eImportStatusCFD
    ''' <summary>
    ''' When True, informational message boxes and yes/no prompts are skipped throughout the form,
    ''' and any prompt's default path is taken.
    ''' </summary>
    Private m_AutoProcess As Boolean = False

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Read by InitData during Load and by the start and send logic, so it has to be set before the
    ''' form is shown; only Recibido enables sending responses to suppliers.
    ''' </summary>
    Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

    Public Property CFDImportStatus() As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(value As eImportStatusCFD)
            m_CFDImportStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Read in Load to decide whether to auto-start, so it must be assigned before the form loads.
    ''' </summary>
    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(value As Boolean)
            m_AutoProcess = value
        End Set
    End Property


#End Region

#Region "Eventos"

    ''' <summary>
    ''' Guards against losing unsaved work: closing with rows in the grid and no saved session
    ''' either prompts or saves automatically.
    ''' </summary>
    Private Sub xFEC610013_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (Not SessionHasBeenSaved) AndAlso XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            ' GetChanges returns Nothing when the table has no added, modified or deleted rows,
            ' which is why the Nothing check comes first.
            Dim dtChanges As DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges()
            If dtChanges IsNot Nothing AndAlso dtChanges.Rows.Count > 0 Then
                ' Only an interactive No cancels the close; a Yes, or any close in auto mode,
                ' falls through to saving.
                If (Not m_AutoProcess) AndAlso (MessageBox.Show($"La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {SaveAndFinishBarLargeButtonItem.Caption}. ¿Desea guardar la sesion y salir?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                    e.Cancel = True
                Else
                    ' PerformClick runs the save handler only if bEnableEvents is True at this
                    ' moment, because that handler is guarded by the flag.
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If
            Else
                ' With rows present but no pending changes, the session is still saved before
                ' closing.
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If

        End If
    End Sub

    ''' <summary>
    ''' bStart makes the body run once even if Load fires again; bEnableEvents blocks toolbar
    ''' handlers while setup runs.
    ''' </summary>
    Private Sub xFEC610013_Load(sender As Object, e As EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                ' Showing the form and pumping messages paints it before the slower configuration
                ' and file loading start.
                Me.Show()
                Application.DoEvents()
                Try
                    ' Loads the global interface configuration that controls auto-start,
                    ' close-when-finished and the administrator email address.
                    gInterfaseBetaConfig = (New BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL).LoadConfiguration()
                    ImportCFD = New CLS_ImportCFD
                    Dim Instance As String
                    ' Enum.GetNames orders names by their underlying values, and the combo's
                    ' index, not a parsed enum value, is what InitData receives as the status Id.
                    For Each Instance In [Enum].GetNames(GetType(eImportStatusCFD))
                        ComboBoxEditStatus.Properties.Items.Add(Instance)
                    Next
                    ComboBoxEditStatus.SelectedIndex = 0
                    ' InitData sets bEnableEvents back to True in its Finally, so the PerformClick
                    ' below reaches the start handler even though Load cleared the flag.
                    Me.InitData(ComboBoxEditStatus.SelectedIndex)
                    ' The unattended path: with a configuration whose AutoStart is set, the whole
                    ' pipeline runs at once; with no configuration the form reports it and closes.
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
                    MessageBox.Show($"xFEC610012.Load: {ex.Message}")
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each chosen XML file as a new row holding its full path, short name and file text.
    ''' Unlike LoadFilesFromDirectory it does not skip paths already in the table.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                Dim _FileList As String() = CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
                For Each _File As String In _FileList
                    If Not String.IsNullOrEmpty(_File) Then
                        Dim cfdFile As New IO.FileInfo(_File)

                        ' Paths that no longer exist are silently skipped.
                        If cfdFile.Exists Then
                            Dim NewRow As DataRow
                            NewRow = dtCFDIn.NewRow
                            NewRow.Item("CFDFileName") = _File
                            ' FileName is filled only if the table defines that column, so tables
                            ' without it still accept new rows.
                            If dtCFDIn.Columns.Contains("FileName") Then NewRow.Item("FileName") = cfdFile.Name
                            NewRow.Item("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(_File, Nothing)
                            dtCFDIn.Rows.Add(NewRow)
                        End If
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show($"SelectFileBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' An empty result from the folder picker means the user cancelled, and nothing is loaded; an
    ''' invalid folder surfaces as the exception raised by LoadFilesFromDirectory.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim InputDirectory As String
                InputDirectory = CLS_Directory.SelectPath
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(InputDirectory) Then
                    LoadFilesFromDirectory(InputDirectory)
                End If
            Catch ex As Exception
                MessageBox.Show($"DirectoryBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Full pipeline: validate, import, mail suppliers (received documents only), report to the
    ''' administrator, then save. It is skipped when the table is empty, but the close-when-finished
    ''' setting is honoured either way.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    ' This calls the form's own Validate below, which validates through the web
                    ' service or the local business layer.
                    Me.Validate()
                    SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs()
                    SetProgramMessage("Enviando resultados a los proveedores...")
                    ' Both send steps run with InteractiveMode False, so no mail counts are shown;
                    ' failures are reported or logged inside those methods.
                    If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Recibido Then SendResponseToSuppliers(False)
                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator(False)
                    ' The flag is raised briefly so the save handler's guard lets PerformClick
                    ' through, then lowered again until this handler's Finally runs.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False
                End If
                ' Checked after the pipeline and outside the row check, so an auto-started session
                ' with nothing to process still closes when configured to.
                If gInterfaseBetaConfig IsNot Nothing Then
                    If gInterfaseBetaConfig.CloseWhenFinish Then
                        Me.Close()
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show($"StartProcessBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Validates every loaded row, then recomputes which toolbar buttons are enabled from the
    ''' results.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    ' The progress control is centred before being shown, because the form may
                    ' have been resized since it was last placed.
                    Me.RelocateProgressControl()
                    XtraProgressControl1.Visible = True
                    SetProgramMessage("Validando facturas...")
                    Me.Validate()
                    EnableValidationButtons()
                    If Not m_AutoProcess Then MessageBox.Show("Proceso de validación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los archivos a validar.")
                End If
            Catch ex As Exception
                MessageBox.Show($"ValidateBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                XtraProgressControl1.Visible = False
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Imports through the business layer, shows a wait form while it runs, and reports the count
    ''' it returns. The Finally closes the wait form only when it is still visible, since an
    ''' exception can occur before it opens.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Importando documentos...")
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Importando facturas...")
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                Dim intCFDsImported As Integer = ImportCFDBAL.ImportCFDs
                EnableValidationButtons()
                ' RefreshDataSource makes the grid show the flags the import wrote into the bound
                ' table.
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If intCFDsImported > 0 Then
                    If Not m_AutoProcess Then MessageBox.Show($"{intCFDsImported} facturas importadas correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Not m_AutoProcess Then MessageBox.Show("No fue posible importar ninguna factura.")
                End If
            Catch ex As Exception
                MessageBox.Show($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same supplier send as the pipeline, but with InteractiveMode True so the number of mails
    ''' sent is shown.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SendResponseToSuppliers(True)
            Catch ex As Exception
                MessageBox.Show($"SendResponseBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Persists the session through the business layer. SessionHasBeenSaved is set only after
    ''' SaveAndFinishSesion returns, so a failed save leaves the close prompt in place.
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
                MessageBox.Show($"SaveAndFinishBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes checked rows, but only while the status filter shows invalid documents. A return of
    ''' zero means nothing was deleted, and the user is advised to save the session first.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")
                ' EditValue holds the selected enum name as text, so it is compared with the name
                ' string of Invalido.
                If dtCFDIn IsNot Nothing AndAlso dtCFDIn.Rows.Count > 0 AndAlso (ComboBoxEditStatus.EditValue = eImportStatusCFD.Invalido.ToString) Then
                    Dim ImportCFD As New CLS_ImportCFD
                    ' A local CLS_ImportCFD is created here, separate from the field of the same
                    ' name.
                    If ImportCFD.DeleteInvalidSelection(ImportCFDBAL.ImportCFDXMLTable, TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show($"EliminarBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Clearing the selection in Finally means checkmarks never carry over to the next
                ' delete, whether or not it succeeded.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens a print preview of the grid as it currently stands, including any filter applied.
    ''' </summary>
    Private Sub ReportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show($"ReportBarLargeButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The chosen folder is passed to the business layer only on the next InitData call, and to the
    ''' web service on each Validate call.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ProcessedPathButtonEdit.Text = CLS_Directory.SelectPath
            Catch ex As Exception
                MessageBox.Show($"ProcessedPathButtonEdit_ButtonClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps toolbar state in step with the grid whenever the grid's data source is replaced.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Recentres the progress control after the user finishes resizing.
    ''' </summary>
    Private Sub xFEC610013_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Me.RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Reloads the data for the selected status index. Delete is enabled for every status except
    ''' the first name in the combo.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        Me.InitData(ComboBoxEditStatus.SelectedIndex)
        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Prints the validation details through the grid control; it changes no data.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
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

#Region "Funciones"

    ''' <summary>
    ''' Enables the five main buttons when the grid has any data rows, then narrows Import and Send
    ''' Response using flags in the bound table.
    ''' </summary>
    Private Sub EnableValidationButtons()
        ValidateBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ImportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SendResponseBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ReportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SaveAndFinishBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ' On the first InitData call the business object does not exist yet, so only the row-count
        ' rules apply. Later calls read the previous table, because InitData calls this before
        ' replacing it.
        If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing Then
            ' Import requires at least one row whose IsValid has been set to 0 or 1, meaning
            ' validation has run on it.
            Dim RowsValidated As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = RowsValidated IsNot Nothing AndAlso RowsValidated.Length > 0
            ' Responses require at least one row with Imported set, and apply only to received
            ' documents.
            Dim Rows As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            SendResponseBarLargeButtonItem.Enabled = (CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Recibido AndAlso Rows IsNot Nothing AndAlso Rows.Length > 0)
        End If
        ' An empty grid starts a fresh session, so the next close with new rows will ask again.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            SessionHasBeenSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Mails results to suppliers when any row carries an Imported value. With none, an interactive
    ''' user may still choose to send; in auto mode nothing is sent. InteractiveMode only decides
    ''' whether the count of mails sent is shown.
    ''' </summary>
    Private Sub SendResponseToSuppliers(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            ' Same filter as in EnableValidationButtons, so this method runs exactly when the
            ' button would be enabled, apart from the prompt.
            Dim RowsImported As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim _ResultCode As Boolean = False
            If RowsImported IsNot Nothing AndAlso RowsImported.Length > 0 Then
                _ResultCode = True
            Else
                ' This question is asked whenever AutoProcess is False, even when InteractiveMode
                ' is False, as in the pipeline.
                If (Not m_AutoProcess) AndAlso (MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    _ResultCode = True
                End If
            End If
            ' _ResultCode is already True whenever rows were found, so this amounts to checking
            ' _ResultCode alone.
            If (RowsImported IsNot Nothing AndAlso RowsImported.Length > 0) OrElse _ResultCode Then
                Dim intMailsSent As Integer = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If intMailsSent > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show($"{intMailsSent} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If
            End If
        Catch ex As Exception
            ' In auto mode exceptions here are swallowed without notice, so the pipeline continues
            ' to the administrator report.
            If Not m_AutoProcess Then MessageBox.Show($"SendResponseToSuppliers: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Same gating as SendResponseToSuppliers, but sends one report to the address in the interface
    ''' configuration. In auto mode a failure goes to the Windows Application event log instead of a
    ''' dialog.
    ''' </summary>
    Private Sub SendReportToAdministrator(ByVal InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            Dim RowsImported As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim _ResultCode As Boolean = False
            If RowsImported IsNot Nothing AndAlso RowsImported.Length > 0 Then
                _ResultCode = True
            Else
                If (Not m_AutoProcess) AndAlso (MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    _ResultCode = True
                End If
            End If
            If (RowsImported IsNot Nothing AndAlso RowsImported.Length > 0) OrElse _ResultCode Then
                ' Requires gInterfaseBetaConfig to be loaded; if it is Nothing the exception is
                ' handled by the Catch below.
                Dim intMailsSent As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If intMailsSent > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show($"{intMailsSent} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If
            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show($"SendReportToAdministrator: {ex.Message}")
            Else
                CLS_EventLog.WriteToEventLog($"[Valida.NET: {ex.Message}]", "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Centres the 60×60 area of the progress control on the form; forms 60 pixels or smaller in
    ''' either dimension leave it where it is.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            ' For an 800×600 form: (800/2)−30 = 370 and (600/2)−30 = 270, so the control is placed
            ' at (370, 270).
            Dim ProgressControlLocation As Point = New Point((Me.Width / 2) - 30, (Me.Height / 2) - 30)
            XtraProgressControl1.Location = ProgressControlLocation
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the session data for status index Id. It refills the direction combo, loads general
    ''' configuration once, creates a new business object and binds its table to the grid, pulls in
    ''' files from the configured input folder, and rebinds the progress control.
    ''' </summary>
    Public Sub InitData(ByVal Id As Integer)
        Try
            ' Runs before the new business object is created, so button state reflects the
            ' previous table; the ValidateFilesGridView_DataSourceChanged handler updates it again
            ' once the grid is bound to the new table.
            EnableValidationButtons()
            Dim strDirectionRange() As String = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each Instance As String In strDirectionRange
                ImportDirectionComboBoxEdit.Properties.Items.Add(Instance)
            Next
            ' The enum value is used as the index, which matches the list of names when the enum's
            ' values run 0, 1, 2 and so on.
            ImportDirectionComboBoxEdit.SelectedIndex = Me.CFDDirection
            SetProgramMessage("Se carga la configuración general...")
            ' General configuration is loaded only once and then shared through the global; later
            ' calls reuse the cached copy.
            If gGeneralConfig Is Nothing Then gGeneralConfig = (New BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory
            SetProgramMessage("Cargando variables globales...")
            ' The processed path is taken from the text box here, so a folder picked earlier in
            ' ProcessedPathButtonEdit is applied on this call.
            ImportCFDBAL = New CLS_ImportCFDBAL(Me.CFDDirection, ProcessedPathButtonEdit.Text, Id)
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn
            ' A missing input folder is skipped silently here, unlike the form's
            ' LoadFilesFromDirectory, which throws.
            If IO.Directory.Exists(gGeneralConfig.ImportInputDirectory) Then
                ImportCFDBAL.LoadFilesFromDirectory(gGeneralConfig.ImportInputDirectory)
            End If
            ' Old bindings point at the previous business object's ProgressTable. WinForms rejects
            ' a second binding to the same property, so they are cleared before being added again.
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            MessageBox.Show($"xFEC610012.InitData: {ex.Message}")
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Validates every row. When web-service validation is off, it delegates to the business layer
    ''' in one call. Otherwise it walks the grid row by row, sends each row to the service as a
    ''' one-row table, and copies the returned fields back into dtCFDIn.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then gGeneralConfig = (New BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
        If Not gGeneralConfig.ValidateXMLforWebService Then
            ImportCFDBAL.ValidateSATRequirements()
            Return
        End If
        ' With the web service enabled and an empty grid, nothing is validated and no wait form
        ' opens.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            Dim _FacturakServiceProxy As New BusinessLayer.CLS_FacturakServiceProxy
            _FacturakServiceProxy.ActiveService = _FacturakServiceProxy.FacturakServiceActive
            ' The walk follows the grid's visible order, so sorting or filtering the grid changes
            ' which rows are visited and in what order.
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
            SplashScreenManager1.ShowWaitForm()
            Try
            ' FileRowIndex counts visible rows for the caption; it also advances on rows skipped
            ' by the check below, so the caption counts rows, not documents.
            Dim IsLast As Boolean = False
            Dim FileRowIndex As Integer = 1
            While Not IsLast
                Dim dtRowFile As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                ' Skips positions that have no data row or whose row belongs to another table, so
                ' only dtCFDIn rows are sent.
                If dtRowFile IsNot Nothing AndAlso dtRowFile.Table IsNot Nothing AndAlso dtRowFile.Table Is dtCFDIn Then
                    SplashScreenManager1.SetWaitFormCaption($"Validando factura {FileRowIndex} de {XtraImportCFDGrid1.ValidateFilesGridView.RowCount}")
                    SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                    ' Clone copies the schema without rows, giving a one-row table shaped exactly
                    ' like dtCFDIn to send to the service.
                    Dim dtToValidateRequirements As DataTable = dtCFDIn.Clone
                    Dim NewRow As DataRow = dtToValidateRequirements.NewRow
                    NewRow("num_doc") = dtRowFile("num_doc")
                    NewRow("CreationDate") = dtRowFile("CreationDate")
                    NewRow("CFDFileName") = dtRowFile("CFDFileName")
                    NewRow("FileName") = dtRowFile("FileName")
                    NewRow("CFDStruct") = dtRowFile("CFDStruct")
                    NewRow("OriginalString") = dtRowFile("OriginalString")
                    NewRow("Certificate") = dtRowFile("Certificate")
                    NewRow("Folios") = dtRowFile("Folios")
                    NewRow("DigitalSeal") = dtRowFile("DigitalSeal")
                    NewRow("BasicContent") = dtRowFile("BasicContent")
                    NewRow("IsValid") = dtRowFile("IsValid")
                    NewRow("ResultMessage") = dtRowFile("ResultMessage")
                    NewRow("Version") = dtRowFile("Version")
                    NewRow("Imported") = dtRowFile("Imported")
                    NewRow("InvoiceDate") = dtRowFile("InvoiceDate")
                    NewRow("EmisorRFC") = dtRowFile("EmisorRFC")
                    NewRow("EmisorRazonSocial") = dtRowFile("EmisorRazonSocial")
                    NewRow("EmisorEmail") = dtRowFile("EmisorEmail")
                    NewRow("ReceptorRFC") = dtRowFile("ReceptorRFC")
                    NewRow("ReceptorRazonSocial") = dtRowFile("ReceptorRazonSocial")
                    NewRow("Serie") = dtRowFile("Serie")
                    NewRow("Folio") = dtRowFile("Folio")
                    NewRow("UUID") = dtRowFile("UUID")
                    NewRow("TotalAmount") = dtRowFile("TotalAmount")
                    NewRow("Currency") = dtRowFile("Currency")
                    NewRow("IsResultSent") = dtRowFile("IsResultSent")
                    NewRow("IsActive") = dtRowFile("IsActive")
                    NewRow("CFDDirection") = dtRowFile("CFDDirection")
                    NewRow("CFDXMLString") = dtRowFile("CFDXMLString")
                    dtToValidateRequirements.Rows.Add(NewRow)
                    Try
                        ' The service receives the combo indexes for direction and status plus the
                        ' processed path as currently shown on screen.
                        Dim dtCFDValidated As DataTable = _FacturakServiceProxy.ValidateSATRequirementsWebService(ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, ComboBoxEditStatus.SelectedIndex, dtToValidateRequirements)
                        ' Results are matched back by file name, so every dtCFDIn row with that
                        ' FileName receives the same values.
                        RefreshdtCFDIn(dtCFDValidated, NewRow.Item("FileName"))
                        Application.DoEvents()
                        XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    Catch ex As Exception
                        ' A failure on one row marks only that row invalid with the exception
                        ' text, and the loop moves on to the next row.
                        dtRowFile.Item("IsValid") = False
                        dtRowFile.Item("ResultMessage") = ex.Message
                    End Try
                End If
                ' The last-row check runs before MoveNext, so the final row is processed once and
                ' then the loop ends.
                IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                FileRowIndex += 1
            End While
            Finally
            SplashScreenManager1.CloseWaitForm()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies validation results from the first row of dtCFDInRows onto every row with a matching
    ''' FileName. The result table must hold at least one row; CFDXMLString and num_doc are not
    ''' copied back.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        If dtCFDInRows IsNot Nothing Then
            ' Doubling quotes keeps the Select expression valid: a file named O'Brien.xml becomes
            ' Filename = 'O''Brien.xml'.
            Dim FindedRows As DataRow() = dtCFDIn.Select(String.Format("Filename = '{0}'", Replace(FileName, "'", "''")))
            For Each RowFinded As DataRow In FindedRows
                RowFinded.Item("CFDStruct") = dtCFDInRows.Rows(0).Item("CFDStruct")
                RowFinded.Item("OriginalString") = dtCFDInRows.Rows(0).Item("OriginalString")
                RowFinded.Item("Certificate") = dtCFDInRows.Rows(0).Item("Certificate")
                RowFinded.Item("Folios") = dtCFDInRows.Rows(0).Item("Folios")
                RowFinded.Item("DigitalSeal") = dtCFDInRows.Rows(0).Item("DigitalSeal")
                RowFinded.Item("BasicContent") = dtCFDInRows.Rows(0).Item("BasicContent")
                RowFinded.Item("IsValid") = dtCFDInRows.Rows(0).Item("IsValid")
                RowFinded.Item("ResultMessage") = dtCFDInRows.Rows(0).Item("ResultMessage")
                RowFinded.Item("Version") = dtCFDInRows.Rows(0).Item("Version")
                RowFinded.Item("Imported") = dtCFDInRows.Rows(0).Item("Imported")
                RowFinded.Item("InvoiceDate") = dtCFDInRows.Rows(0).Item("InvoiceDate")
                RowFinded.Item("EmisorRFC") = dtCFDInRows.Rows(0).Item("EmisorRFC")
                RowFinded.Item("EmisorRazonSocial") = dtCFDInRows.Rows(0).Item("EmisorRazonSocial")
                RowFinded.Item("EmisorEmail") = dtCFDInRows.Rows(0).Item("EmisorEmail")
                RowFinded.Item("ReceptorRFC") = dtCFDInRows.Rows(0).Item("ReceptorRFC")
                RowFinded.Item("ReceptorRazonSocial") = dtCFDInRows.Rows(0).Item("ReceptorRazonSocial")
                RowFinded.Item("Serie") = dtCFDInRows.Rows(0).Item("Serie")
                RowFinded.Item("Folio") = dtCFDInRows.Rows(0).Item("Folio")
                RowFinded.Item("UUID") = dtCFDInRows.Rows(0).Item("UUID")
                RowFinded.Item("TotalAmount") = dtCFDInRows.Rows(0).Item("TotalAmount")
                RowFinded.Item("Currency") = dtCFDInRows.Rows(0).Item("Currency")
                RowFinded.Item("IsResultSent") = dtCFDInRows.Rows(0).Item("IsResultSent")
                RowFinded.Item("IsActive") = dtCFDInRows.Rows(0).Item("IsActive")
                RowFinded.Item("CFDDirection") = dtCFDInRows.Rows(0).Item("CFDDirection")
            Next
        End If
    End Sub

    Private Function MessageBoxControler(ByVal MessageString As String) As String
        Dim Result As String = Nothing
        If Not m_AutoProcess Then
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Adds each .xml file in the folder that is not already in dtCFDIn, showing progress in a wait
    ''' form. A missing or empty folder path throws. Errors are logged to the console and rethrown
    ''' with a prefix, and the wait form is closed in Finally either way.
    ''' </summary>
    Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso IO.Directory.Exists(InputDirectory) Then
                Dim FilesArray As String() = IO.Directory.GetFiles(InputDirectory, "*.xml")
                If FilesArray IsNot Nothing AndAlso FilesArray.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim FileIndex As Integer = 1
                    For Each xmlFileName As String In FilesArray
                        SplashScreenManager1.SetWaitFormCaption($"Cargando archivo {FileIndex} de {FilesArray.Length}...")
                        SplashScreenManager1.SetWaitFormDescription($"{xmlFileName}...")
                        ' With a'b.xml as the path, this builds the filter CfdFileName='a''b.xml',
                        ' so the quote does not end the string literal.
                        Dim RowFilter As String = $"{"CfdFileName"}='{Replace(xmlFileName, "'", "''")}'"
                        Dim RowsFinded As DataRow() = dtCFDIn.Select(RowFilter)
                        ' A path already in the table is skipped, so loading the same folder twice
                        ' adds no duplicate rows.
                        If RowsFinded IsNot Nothing AndAlso RowsFinded.Length = 0 Then
                            Dim cfdFile As New IO.FileInfo(xmlFileName)
                            If cfdFile.Exists Then
                                Dim NewRow As DataRow = dtCFDIn.NewRow
                                NewRow.Item("CfdFileName") = xmlFileName
                                If dtCFDIn.Columns.Contains("FileName") Then NewRow.Item("FileName") = cfdFile.Name
                                NewRow.Item("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(cfdFile.FullName, Nothing)
                                dtCFDIn.Rows.Add(NewRow)
                            End If
                        End If
                        FileIndex += 1
                    Next
                End If
            Else
                ' This exception is caught just below and rethrown with the method prefix, so
                ' callers see both messages.
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim ErrorMessage As String = $"CLS_ImportCFDBAL.LoadFilesFromDirectory: {ex.Message}"
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Function

#End Region

End Class
