' Windows form that loads supplier rows from Excel workbooks into a grid and saves them as
' supplier records in the database of each company named in the rows. LoadExcelFile fills the
' shared dtSuppliers table, VerifyBindingFields checks its columns against the configured
' bindings, and ImportSuppliers groups rows by the company code column, switches the global
' connection per company, clears the supplier marker and saves each row by RFC. In interactive use
' the import runs on ImportWorker and reports back through RowAddMessage and the progress bar.
' When IsAutomatic is set before the form loads, AutomaticImport instead processes every workbook
' in the input directory synchronously, files each one under Procesados or Errores, and closes the
' form.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor.CLS_TorlaTia_Info
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid

Public Class xFEC1160010
    ''' <summary>
    ''' Import settings: input directory, header row, company code column, multi-company group and
    ''' the list pairing entity properties (FieldName) with spreadsheet columns (BindingFieldName).
    ''' Loaded on form load and reloaded after the config dialog.
    ''' </summary>
    Dim ConfigInfo As GeneralConfig = Nothing
    ''' <summary>
    ''' Resolves a company code plus group to a project configuration;
    ''' ChangeConfig99ConnectionByCode reads it.
    ''' </summary>
    Dim MultiCompanyConfigInfo As EntityObjects.CLS_MultiCompanyConfigInfo = Nothing
    ''' <summary>
    ''' Rows of the last loaded workbook, with every sheet merged into one table. LoadExcelFile
    ''' replaces it, the grid binds to it, and both import paths read it and write each row's
    ''' Message column.
    ''' </summary>
    Dim dtSuppliers As DataTable = Nothing
    ''' <summary>
    ''' Runs ImportSuppliers off the UI thread in interactive mode. It is created at the end of
    ''' Load, after any automatic import has already run.
    ''' </summary>
    Dim ImportWorker As BackgroundWorker
    ''' <summary>
    ''' Path of the last loaded workbook, used only in the missing-code-column error text.
    ''' </summary>
    Dim FileLoaded As String
    Dim _IsAutomatic As Boolean

    ''' <summary>
    ''' Must be set before the form is shown, because Load reads it to choose automatic processing.
    ''' When True, every MessageBox in the form is suppressed except the one in the export handler.
    ''' </summary>
    Public Property IsAutomatic() As Boolean
        Get
            Return _IsAutomatic
        End Get
        Set(ByVal value As Boolean)
            _IsAutomatic = value
        End Set
    End Property

    ''' <summary>
    ''' On error only the message is shown. If the failure comes before the worker is created, the
    ''' toolbar handlers that read ImportWorker.IsBusy will then fail.
    ''' </summary>
    Private Sub xFEC1160010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name

            ConfigInfo = CLS_TorlaTia_Info.LoadConfig()
            MultiCompanyConfigInfo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_MultiCompanyConfigInfo.LoadConfig()

            ' Colours the grid columns that have no binding; the boolean result is not needed
            ' here.
            VerifyBindingFields()

            ' Runs to completion and closes the form before the worker below is created, so
            ' automatic mode never uses the worker.
            If IsAutomatic Then
                AutomaticImport()
            End If

            ImportWorker = New BackgroundWorker()
            With ImportWorker
                .WorkerSupportsCancellation = True
                .WorkerReportsProgress = True
                AddHandler .DoWork, AddressOf DoWork
                AddHandler .ProgressChanged, AddressOf ProgressChanged
                AddHandler .RunWorkerCompleted, AddressOf RunWorkerCompleted
            End With
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show(String.Format("xFEC1160010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a workbook and loads it into the grid. Loading is refused while an import
    ''' is running, because the import reads and writes the same table.
    ''' </summary>
    Private Sub CargarExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CargarExcelBarButtonItem.ItemClick
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then
                MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        End If

        ' The flag is cleared for the whole handler and restored in Finally, so a repeated click
        ' while this runs does nothing.
        If bEnableEvents Then : bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor : Dim WaitDialogForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WinForms.WaitForm1), False, True)
            Try
                Dim ofdBrowse As New OpenFileDialog
                ' Starts the dialog in the configured input directory only if that directory
                ' exists; otherwise the dialog keeps its default.
                If ConfigInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ConfigInfo.InputDirectory) AndAlso IO.Directory.Exists(ConfigInfo.InputDirectory) Then
                    ofdBrowse.InitialDirectory = ConfigInfo.InputDirectory
                End If

                ' Exit Sub here still runs Finally, which disposes the splash manager and restores
                ' the cursor and the flag.
                If ofdBrowse.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                WaitDialogForm.ShowWaitForm()
                WaitDialogForm.SetWaitFormCaption("Espere un momento...")
                WaitDialogForm.SetWaitFormDescription("Cargando archivo de Excel")

                LoadExcelFile(ofdBrowse.FileName)

            Catch ex As Exception
                ' The wait form is closed before the message box so it does not cover the error.
                If WaitDialogForm.IsSplashFormVisible Then WaitDialogForm.CloseWaitForm()
                If Not IsAutomatic Then
                    MessageBox.Show(String.Format("CargarExcelBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Finally
                If WaitDialogForm.IsSplashFormVisible Then WaitDialogForm.CloseWaitForm()
                WaitDialogForm.Dispose() : WaitDialogForm = Nothing
                Me.Cursor = Cursors.Default : bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The button also acts as Stop. While the worker is busy it offers cancellation, which
    ''' ImportSuppliers checks between companies and between rows. Otherwise it starts the import of
    ''' dtSuppliers on the worker.
    ''' </summary>
    Private Sub ImportarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportarBarButtonItem.ItemClick
        If ImportWorker.IsBusy AndAlso Not IsAutomatic Then
            If MessageBox.Show("El proceso se encuentra en ejecución. ¿Desea detenerlo?", "Detener", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ImportWorker.CancelAsync()
            End If
            Exit Sub
        End If

        If bEnableEvents Then : bEnableEvents = False
            Try
                ' A table with zero rows, or one not loaded yet, leaves the worker idle.
                If dtSuppliers Is Nothing OrElse dtSuppliers.Rows.Count <= 0 Then
                    If Not IsAutomatic Then
                        MessageBox.Show("No hay registros a importar.", "Importación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Exit Sub
                End If

                Dim msg As String
                ' A False result means at least one grid column has no binding and will be
                ' ignored. The user is warned in the question instead.
                If VerifyBindingFields() Then
                    msg = "¿Importar proveedores a la base de datos?"
                Else
                    msg = String.Format("Los campos No viculados no serán importados a la base de datos.{0} ¿Continuar con la importación de proveedores?", vbNewLine)
                End If

                ' In automatic mode the confirmation is taken as Yes without showing a dialog.
                If If(IsAutomatic, Windows.Forms.DialogResult.Yes, MessageBox.Show(msg, "Importación", MessageBoxButtons.YesNo, MessageBoxIcon.Question)) = Windows.Forms.DialogResult.Yes Then
                    ImportWorker.RunWorkerAsync(dtSuppliers)

                    ' Switches the button to its Stop look; RunWorkerCompleted switches it back.
                    ImportarBarButtonItem.LargeImageIndex = 0
                    ImportarBarButtonItem.Caption = "Detener"
                End If

            Catch ex As Exception
                If Not IsAutomatic Then
                    MessageBox.Show(String.Format("ImportarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the binding configuration dialog with the current grid column names, then reloads both
    ''' configurations so later imports and the column colours use the saved values.
    ''' </summary>
    Private Sub ConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConfigBarButtonItem.ItemClick
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then
                MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        End If

        If bEnableEvents Then : bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim ListBindingFields As New List(Of String)
                For Each column As DevExpress.XtraGrid.Columns.GridColumn In SuppliersGridView.Columns
                    ListBindingFields.Add(column.FieldName)
                Next

                With New xFEC1170010 With {.BindingFieldsList = ListBindingFields, .ShowInTaskbar = False}
                    .ShowDialog()
                    .Dispose()
                End With
                ConfigInfo = CLS_TorlaTia_Info.LoadConfig()
                MultiCompanyConfigInfo = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_MultiCompanyConfigInfo.LoadConfig()
                VerifyBindingFields()
            Catch ex As Exception
                If Not IsAutomatic Then
                    MessageBox.Show(String.Format("ConfigBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Finally
                Me.Cursor = Cursors.Default : bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Highlights rows whose Message contains "Error", which the catch blocks of ImportSuppliers
    ''' write. A row with no message yet gives Nothing, the Contains call throws, and the empty
    ''' Catch leaves the row unstyled.
    ''' </summary>
    Private Sub SuppliersGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles SuppliersGridView.RowStyle
        Try
            Dim msg As String = SuppliersGridView.GetRowCellValue(e.RowHandle, "Message")
            If Not msg.Contains("Error") Then Exit Sub
            e.Appearance.BackColor = Color.FromArgb(255, 64, 57)
            e.Appearance.BackColor2 = Color.Bisque
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Returning the result and the cancel flag through e lets
    ''' RunWorkerCompleted report error, cancellation or success.
    ''' </summary>
    Sub DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        e.Result = ImportSuppliers(e.Argument, sender, e)
    End Sub

    ''' <summary>
    ''' Raised on the UI thread, so the progress bar can be set directly.
    ''' </summary>
    Sub ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            ProgressBarControl1.EditValue = e.ProgressPercentage
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show(String.Format("ProgressChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions thrown by ImportSuppliers arrive here as e.Error. Error is checked before
    ''' Cancelled, so a run that fails after a cancel request reports the error.
    ''' </summary>
    Sub RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If Not IsAutomatic Then
                If e.Error IsNot Nothing Then
                    MessageBox.Show(e.Error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf e.Cancelled Then
                    MessageBox.Show("Proceso cancelado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Proceso finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show(String.Format("RunWorkerCompleted: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Finally
            ' Restored in Finally so the button returns to Import even when the message box fails.
            ImportarBarButtonItem.LargeImageIndex = 1
            ImportarBarButtonItem.Caption = "Importar"
        End Try
    End Sub

    ''' <summary>
    ''' Exports the grid's current contents, including import messages, and opens the resulting
    ''' Excel file.
    ''' </summary>
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then
                MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        End If
        If bEnableEvents Then : bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(SuppliersGridControl)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.Cursor = Cursors.Default : bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Disposing the tray icon removes it from the notification area when the form closes.
    ''' </summary>
    Private Sub xFEC1160010_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        NotifyIcon1.Dispose()
    End Sub

    ''' <summary>
    ''' Called from ImportSuppliers, which may run on the worker thread. The call is marshalled to
    ''' the UI thread because the rows belong to the table bound to the grid. A Nothing row is
    ''' ignored.
    ''' </summary>
    Public Sub RowAddMessage(CurrentRow As DataRow, Msg As String)
        If InvokeRequired Then
            Invoke(New DelSetMessage(AddressOf RowAddMessage), CurrentRow, Msg)
        Else
            If CurrentRow IsNot Nothing Then
                CurrentRow("Message") = Msg
            End If
        End If
    End Sub

    Delegate Sub DelSetMessage(CurrentRow As DataRow, Msg As String)

    ''' <summary>
    ''' Moves grid focus to a row handle, marshalled to the UI thread the same way as RowAddMessage.
    ''' </summary>
    Public Sub GridFocusRowHandle(index As Integer)
        If InvokeRequired Then
            Invoke(New DelFocusRowHandle(AddressOf GridFocusRowHandle), index)
        Else
            SuppliersGridView.FocusedRowHandle = index
        End If
    End Sub

    Delegate Sub DelFocusRowHandle(index As Integer)

    ''' <summary>
    ''' Repaints the grid control, marshalled to the UI thread when needed.
    ''' </summary>
    Public Sub GridRefresh()
        If InvokeRequired Then
            Invoke(New DelGridRefresh(AddressOf GridRefresh))
        Else
            SuppliersGridControl.Refresh()
        End If
    End Sub

    Delegate Sub DelGridRefresh()

    ''' <summary>
    ''' Returns True only when every grid column except Message has a binding whose BindingFieldName
    ''' equals the column's field name. Unbound columns get a grey cell background and bound ones a
    ''' translucent white. If an exception occurs, for example with no configuration loaded, the
    ''' result stays at the Boolean default False.
    ''' </summary>
    Private Function VerifyBindingFields() As Boolean
        Try
            Dim AllFieldsBound As Boolean = True
            For Each column As DevExpress.XtraGrid.Columns.GridColumn In SuppliersGridView.Columns
                ' Message is added by LoadExcelFile for status text and is never bound.
                If column.FieldName = "Message" Then
                    Continue For
                End If

                Dim bf = ConfigInfo.BindingFieldsList.Find(Function(x) x.BindingFieldName = column.FieldName)

                If bf Is Nothing Then
                    column.AppearanceCell.BackColor = Color.FromArgb(127, 190, 190, 190)
                    AllFieldsBound = False
                Else
                    column.AppearanceCell.BackColor = Color.FromArgb(127, Color.White)
                End If
            Next
            VerifyBindingFields = AllFieldsBound
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Unattended run: hides the form, shows tray balloons, and for each workbook in the input
    ''' directory loads, imports and files it. Each file has its own Try, so one bad workbook is
    ''' moved to Errores and the loop continues. Every log write is wrapped so that a logging
    ''' failure cannot stop the run. Finally always closes the form.
    ''' </summary>
    Private Sub AutomaticImport()
        Try
            Me.Visible = False
            Me.Hide()

            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized

            NotifyIcon1.Visible = True
            NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            NotifyIcon1.BalloonTipText = "Iniciando proceso de importación."
            NotifyIcon1.ShowBalloonTip(3000)
            Try
                PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.{0}({1}): AutomaticImport: {2}", Me.Name, Me.Text, "Proceso iniciado."))
            Catch
            End Try

            ' Without an input directory there are no files to scan; the outer Catch logs this and
            ' shows the error balloon.
            If ConfigInfo Is Nothing OrElse String.IsNullOrWhiteSpace(ConfigInfo.InputDirectory) Then
                Throw New Exception("El directorio de entrada no está configurado.")
            End If

            Dim files As New List(Of String)
            ' Only the top level is scanned. Files already moved into Procesados or Errores are
            ' not picked up again on the next run.
            files.AddRange(IO.Directory.GetFiles(ConfigInfo.InputDirectory, "*.xls", IO.SearchOption.TopDirectoryOnly))
            files.AddRange(IO.Directory.GetFiles(ConfigInfo.InputDirectory, "*.xlsx", IO.SearchOption.TopDirectoryOnly))


            Dim directorio_procesados As String = IO.Path.Combine(ConfigInfo.InputDirectory, "Procesados")
            Dim directorio_errores As String = IO.Path.Combine(ConfigInfo.InputDirectory, "Errores")

            If files IsNot Nothing AndAlso files.Count > 0 Then
                For Each filepath In files
                    Try
                        ' ImportSuppliers is called with no worker, so it runs on this thread and
                        ' reports no progress or cancellation.
                        LoadExcelFile(filepath)

                        ' LoadExcelFile sets dtSuppliers to Nothing after a sheet-level failure,
                        ' and this turns that into a file error.
                        If dtSuppliers Is Nothing Then
                            Throw New Exception(String.Format("No se cargó correctamente el archivo de Excel: {0}", filepath))
                        End If

                        ' A False return (RFC not bound) throws, so the Catch below moves the
                        ' file to Errores.
                        If Not ImportSuppliers(dtSuppliers) Then
                            Throw New Exception(String.Format("No se encuentra vinculado el campo RFC en el archivo de Excel: {0}", filepath))
                        End If

                        Try
                            PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.{0}({1}): AutomaticImport: {2}", Me.Name, Me.Text, String.Format("Archivo procesado correctamente: {0}", filepath)))
                        Catch
                        End Try

                        Try
                            ' Existing files with the same name in Procesados are deleted first,
                            ' because File.Move fails when the target exists.
                            If Not IO.Directory.Exists(directorio_procesados) Then IO.Directory.CreateDirectory(directorio_procesados)
                            Dim NewFilePath As String = IO.Path.Combine(directorio_procesados, IO.Path.GetFileName(filepath))
                            If IO.File.Exists(NewFilePath) Then IO.File.Delete(NewFilePath)
                            IO.File.Move(filepath, NewFilePath)

                            ' After the move, a copy of the table with each row's Message is saved
                            ' next to it. For book.xlsx the name has the form "book.xlsx
                            ' [yyyyMMddHHmmssfff][PROCESADO].xls", so repeated runs do not
                            ' overwrite each other.
                            NewFilePath = IO.Path.Combine(directorio_procesados, String.Format("{0} [{1}][PROCESADO].xls", IO.Path.GetFileName(filepath), Now.ToString("yyyyMMddHHmmssfff")))
                            PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtSuppliers, NewFilePath)
                        Catch
                        End Try
                    Catch ex As Exception
                        Try
                            PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.{0}({1}): AutomaticImport: {2}", Me.Name, Me.Text, ex.Message))
                        Catch
                        End Try

                        ' The failed workbook is moved to Errores and replaces any earlier file
                        ' with the same name. A move failure is ignored, which leaves the file in
                        ' place for the next run.
                        Try
                            If Not IO.Directory.Exists(directorio_errores) Then IO.Directory.CreateDirectory(directorio_errores)
                            Dim NewFilePath As String = IO.Path.Combine(directorio_errores, IO.Path.GetFileName(filepath))
                            If IO.File.Exists(NewFilePath) Then IO.File.Delete(NewFilePath)
                            IO.File.Move(filepath, NewFilePath)
                        Catch
                        End Try
                    End Try
                Next
            End If

            ' Shown after all files, whether or not some of them went to Errores.
            NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            NotifyIcon1.BalloonTipText = "Proceso finalizado."
            NotifyIcon1.ShowBalloonTip(3000)
        Catch ex As Exception
            Try
                PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.{0}({1}): AutomaticImport: {2}", Me.Name, Me.Text, ex.Message))
            Catch
            End Try

            NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            NotifyIcon1.BalloonTipText = "El proceso terminó con error."
            NotifyIcon1.ShowBalloonTip(3000)
        Finally
            Try
                PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNET.{0}({1}): AutomaticImport: {2}", Me.Name, Me.Text, "Proceso finalizado."))
            Catch
            End Try

            ' Holds the thread for the same three seconds as the balloon timeout, so the last
            ' balloon can appear before the icon is hidden and the form closes.
            Threading.Thread.Sleep(3000)
            NotifyIcon1.Visible = False
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Replaces dtSuppliers with the contents of the workbook. For each sheet it drops empty rows,
    ''' optionally takes column titles from a configured row, adds a Message column and merges the
    ''' sheet into dtSuppliers. It then rebinds the grid (interactive only), hides Message and
    ''' recolours unbound columns. Any failure is rethrown prefixed with "LoadExcelFile".
    ''' </summary>
    Private Sub LoadExcelFile(FilePath As String)
        Try
            FileLoaded = FilePath
            ' Resets progress so a new file does not show the previous import's percentage.
            ProgressBarControl1.EditValue = 0

            ' The previous table is disposed and replaced before reading, so a failed load never
            ' leaves old rows to be imported.
            If dtSuppliers IsNot Nothing Then
                dtSuppliers.Dispose()
            End If
            dtSuppliers = Nothing
            dtSuppliers = New DataTable

            ' If the workbook returns no tables, the block is skipped: the grid keeps its old
            ' columns and dtSuppliers stays an empty table.
            Dim ds = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataSet(FilePath)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                ' Clearing the columns lets the grid build new ones from the new table's schema
                ' when it is bound below.
                SuppliersGridView.Columns.Clear()
                Try
                    ' Each sheet has its own Try, so a sheet that fails is skipped silently and
                    ' the other sheets are still merged.
                    For Each dt As DataTable In ds.Tables
                        Try
                            'Eliminar renglones vacios.
                            Try
                                ' Builds a filter that matches rows where every column is null or
                                ' empty. With columns A and B it reads "isnull([A],'')='' and
                                ' isnull([B],'')=''".
                                Dim SQLWheres As String = String.Empty
                                For Each column As DataColumn In dt.Columns
                                    If Not String.IsNullOrWhiteSpace(SQLWheres) Then SQLWheres &= " and "
                                    SQLWheres &= String.Format("isnull([{0}],'')=''", column.ColumnName)
                                Next
                                Dim drs = dt.Select(SQLWheres)
                                If drs IsNot Nothing AndAlso drs.Count > 0 Then
                                    For Each rw In drs
                                        rw.Delete()
                                    Next
                                End If
                            Catch

                            End Try

                            'Seteando títulos.
                            Dim ListRowsToRemove As Integer = 1
                            ' Title handling runs only for FirstRow above 1. Example: FirstRow = 3
                            ' gives ListRowsToRemove = 1, so titles come from dt.Rows(1), and the
                            ' loop from 0 to 1 calls Delete on dt.Rows(0) twice. For FirstRow 0 or
                            ' 1 the columns keep the names the reader gave them.
                            If ConfigInfo IsNot Nothing AndAlso ConfigInfo.FirstRow > 1 Then
                                ListRowsToRemove = ConfigInfo.FirstRow - 2
                                Dim index As Integer = 0
                                If dt.Columns.Count <= 0 OrElse dt.Rows.Count <= 0 Then
                                    Continue For
                                End If
                                ' Blank title cells keep the column's existing name, so every
                                ' column still ends up with some name.
                                Dim rw = dt.Rows(ListRowsToRemove)
                                For Each column As DataColumn In dt.Columns
                                    If Not String.IsNullOrWhiteSpace(rw(index).ToString) Then
                                        column.ColumnName = rw(index)
                                    End If
                                    index += 1
                                Next
                                For i = 0 To ListRowsToRemove
                                    dt.Rows(0).Delete()
                                Next
                            End If

                            ' Every sheet gets a Message column, which the import fills with
                            ' per-row status.
                            dt.Columns.Add("Message", GetType(String))
                            ' Merge adds sheet columns missing from dtSuppliers by name, so sheets
                            ' with different headings end up side by side in one table.
                            dtSuppliers.Merge(dt)
                        Catch
                        End Try
                    Next
                Catch ex As Exception
                    ' Reached only if iterating the sheet collection itself fails. Automatic mode
                    ' logs instead of showing a dialog, and dtSuppliers becomes Nothing, which
                    ' AutomaticImport treats as a failed file.
                    If IsAutomatic Then
                        PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile(String.Format("ValidaNet.xFEC1160010.LoadExcelFile: {0}", ex.Message))
                    Else
                        MessageBox.Show(String.Format("Error al tratar de cargar un archivo de Excel: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    If dtSuppliers IsNot Nothing Then
                        dtSuppliers.Dispose() : dtSuppliers = Nothing
                    End If
                End Try

                ' In automatic mode the grid is never bound, so the grid's column lookups below
                ' find nothing from this file.
                If Not IsAutomatic Then
                    SuppliersGridControl.DataSource = dtSuppliers
                End If

                Dim gc = SuppliersGridView.Columns.ColumnByFieldName("Message")
                If gc IsNot Nothing Then
                    gc.Visible = False
                End If

                If Not IsAutomatic Then
                    SuppliersGridView.BestFitColumns()
                End If

                ' Recolours the new columns to show which ones have bindings.
                VerifyBindingFields()
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LoadExcelFile: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Imports the rows, one company at a time. Worker and e are given only on the worker path,
    ''' which enables progress and cancellation. Returns False, without touching any row, when no
    ''' binding for RFC points to a column in the table. Every other failure before the loop is
    ''' rethrown prefixed with "ImportSuppliers", and per-row failures are written to that row's
    ''' Message.
    ''' </summary>
    Private Function ImportSuppliers(ByRef dtDataSource As DataTable, Optional Worker As BackgroundWorker = Nothing, Optional e As System.ComponentModel.DoWorkEventArgs = Nothing) As Boolean
        Try
            If dtDataSource Is Nothing Then
                Throw New Exception("No se recibió el parámetro correcto <dtDataSource>")
            End If

            If ConfigInfo Is Nothing Then
                Throw New Exception("No se ha cargado correctamente la configuración.")
            End If

            If String.IsNullOrWhiteSpace(ConfigInfo.CodeField) Then
                Throw New Exception("El campo que servirá como clave de compañia no está configurado.")
            End If

            ' The company code column must exist in the data, because rows are grouped by it.
            If Not dtDataSource.Columns.Contains(ConfigInfo.CodeField) Then
                Throw New Exception(String.Format("No existe el campo clave <{0}> en el documento seleccionado: {1}.", ConfigInfo.CodeField, FileLoaded))
            End If

            Dim SupplierRFCField As String = Nothing
            ' RFC is the lookup key for existing suppliers, so it must be bound to a column that
            ' exists in this table.
            Dim BindingFieldRFC = ConfigInfo.BindingFieldsList.Find(Function(x) x.FieldName = "RFC")
            If BindingFieldRFC IsNot Nothing Then
                SupplierRFCField = If(dtDataSource.Columns.Contains(BindingFieldRFC.BindingFieldName), BindingFieldRFC.BindingFieldName, Nothing)
            End If

            If SupplierRFCField Is Nothing Then
                If Not IsAutomatic Then
                    MessageBox.Show("No se encuentra vinculado el campo RFC, este campo es requerido. Verifique el vínculo de este campo y que su archivo de Excel contenga esta columna.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return False
            End If

            'Eliminando repetidos================================================================================================================================================================================================
            Dim ListCodeFields As New List(Of String)
            ' First pass: rows with a blank code get a message and are never imported. Each
            ' distinct non-blank code is kept once, in order of first appearance.
            Dim RegistrosEfectivos As Integer = 0
            For Each dr As DataRow In dtDataSource.Rows
                Dim CodeValue As String = dr.Item(ConfigInfo.CodeField).ToString
                If String.IsNullOrWhiteSpace(CodeValue) Then
                    RowAddMessage(dr, "No se encontró la clave de la empresa.")
                    Continue For
                End If

                If Not ListCodeFields.Contains(CodeValue) Then
                    ListCodeFields.Add(CodeValue)
                End If
                RegistrosEfectivos += 1
            Next
            ' Progress starts at the number of rows already settled with a blank code. Example: 50
            ' rows with 5 blank codes start at 5 with Avance = 2, so the first saved row reports 6
            ' × 2 = 12 percent. The Double product is converted to Integer by ReportProgress.
            Dim step4000 As Integer = dtDataSource.Rows.Count - RegistrosEfectivos

            Dim Avance As Double = If(dtDataSource.Rows.Count <= 0, 0, 100 / dtDataSource.Rows.Count)

            ' Each pass switches the global connection to the company's database before touching
            ' its suppliers, so the order matters: switch, reset, then save.
            For Each code In ListCodeFields
                Try
                    ' Cancellation sets e.Cancel for RunWorkerCompleted and leaves the remaining
                    ' companies untouched.
                    If Worker IsNot Nothing AndAlso Worker.CancellationPending AndAlso e IsNot Nothing Then
                        e.Cancel = True : Exit For
                    End If

                    ' A failed switch throws, and the Catch below marks every row of the
                    ' company as an error.
                    If Not ChangeConfig99ConnectionByCode(code) Then
                        Continue For
                    End If

                    ' Clears VALINTERNA on all of the company's suppliers before any row is saved.
                    ' Afterwards, only suppliers saved in this run carry the marker set below.
                    ResetSupplierBookInfo()

                    ' Picks this company's rows. Single quotes in the code are doubled so the
                    ' filter literal stays valid.
                    Dim RowsXcompany = dtDataSource.Select(String.Format("isnull([{0}],'') = '{1}'", ConfigInfo.CodeField, code.Replace("'", "''")))
                    Dim SupplierBal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                    For Each drComp As DataRow In RowsXcompany
                        If Worker IsNot Nothing AndAlso Worker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True : Exit For
                        End If

                        Try
                            If String.IsNullOrWhiteSpace(drComp(SupplierRFCField).ToString) Then
                                Throw New Exception("No se recibió el RFC")
                            End If

                            ' An existing supplier with the same RFC is updated in place and its
                            ' message gets " (Actualizado)". Otherwise a new record is created.
                            Dim SupplierInfo = SupplierBal.GetEntityObjectByRfc(drComp(SupplierRFCField).ToString)
                            Dim Updated As String = String.Empty
                            If SupplierInfo Is Nothing Then
                                SupplierInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo
                            Else
                                Updated = " (Actualizado)"
                            End If
                            ' Marks the supplier as touched by this import; see
                            ' ResetSupplierBookInfo.
                            SupplierInfo.ValInterna = "MM"

                            ' Copies values by reflection: each public property of the supplier
                            ' entity except Id receives the value of the column bound to its name.
                            ' Properties without a binding, or whose column is missing, keep their
                            ' current value.
                            Dim properties = GetType(LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_SupplierInfo).GetProperties
                            For Each property_info In properties
                                'Obteniendo Binding Info
                                If ConfigInfo.BindingFieldsList IsNot Nothing AndAlso Not property_info.Name = "Id" Then
                                    Dim BindingInfo = ConfigInfo.BindingFieldsList.Find(Function(x) x.FieldName = property_info.Name)
                                    If BindingInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(BindingInfo.BindingFieldName) AndAlso drComp.Table.Columns.Contains(BindingInfo.BindingFieldName) Then
                                        Dim value = drComp.Item(BindingInfo.BindingFieldName)
                                        ' Null and DBNull cells are skipped, so an update never
                                        ' blanks an existing field. A value of the wrong type
                                        ' makes SetValue throw, and that row gets an error
                                        ' message.
                                        If value IsNot Nothing AndAlso Not value.Equals(DBNull.Value) Then
                                            property_info.SetValue(SupplierInfo, value)
                                        End If
                                    End If
                                End If
                            Next

                            ' Each row is saved separately, so one failing row does not stop the
                            ' rest of the company.
                            SupplierBal.Save(SupplierInfo)
                            RowAddMessage(drComp, "Importado Ok" & Updated)
                        Catch ex As Exception
                            RowAddMessage(drComp, String.Format("Error al Importar: {0}", ex.Message))
                        End Try

                        ' Counted even for failed rows, so progress tracks rows processed rather
                        ' than rows saved.
                        step4000 += 1

                        If Worker IsNot Nothing Then Worker.ReportProgress(step4000 * Avance)
                    Next
                Catch ex As Exception
                    ' A failure at company level, such as a connection switch or reset failure,
                    ' marks every row of that company with the error and still advances progress
                    ' for them.
                    Dim RowsXcompany = dtDataSource.Select(String.Format("isnull([{0}],'') = '{1}'", ConfigInfo.CodeField, code.Replace("'", "''")))
                    For Each drComp As DataRow In RowsXcompany
                        RowAddMessage(drComp, String.Format("Error al Importar: {0}", ex.Message))

                        step4000 += 1

                        If Worker IsNot Nothing Then Worker.ReportProgress(step4000 * Avance)
                    Next
                End Try
            Next
            ' This forces 100 at the end, also when the run was cancelled partway.
            If Worker IsNot Nothing Then Worker.ReportProgress(100)
            ' True means the run completed or was cancelled; per-row outcomes are only in the
            ' Message column.
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("ImportSuppliers: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Points the global configuration at a project's databases. The project is looked up locally
    ''' first and then through the license service. The project's name, license data and id are
    ''' copied, and three SQL connection strings are built from its server, user, password and
    ''' database. Returns False for an id of 0 or less, for a project not found or with an id of 0
    ''' or less, and for any exception.
    ''' </summary>
    Public Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
        Try
            If ProjectId <= 0 Then Exit Try

            Dim LicenseService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            LicenseService.LicenseServiceActive()

            Dim ProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(ProjectId)
            If ProjectInfo Is Nothing Then
                ProjectInfo = LicenseService.GetProject(ProjectId)
            End If

            If ProjectInfo Is Nothing OrElse ProjectInfo.Id <= 0 Then Exit Try

            With PROCNASA.GLOBAL.CONFIG
                .ProjectName = ProjectInfo.ConfigurationName
                .LicenseSerial = ProjectInfo.LicenseSerial
                .LicenseObjectId = ProjectInfo.LicenseObjectId
                .ProjectCode = ProjectInfo.Id

                .SystemConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                .EstuderConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EstuderServer, ProjectInfo.EstuderUser, ProjectInfo.EstuderPassword, ProjectInfo.EstuderDatabase)
                .PassConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)

                ' The CONN_STRING_* settings are set equal to the three connection strings just
                ' built, so both sets of names point at the same databases.
                .CONN_STRING_SIST = .EstuderConnectionString
                .CONN_STRING_PASS = .PassConnectionString
                .CONN_STRING_BOOK = .SystemConnectionString
            End With

            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Finds the project configuration for a company code within the configured group and switches
    ''' to it. Every failure throws with the project id in the message, so the caller's
    ''' company-level Catch marks that company's rows instead of skipping them.
    ''' </summary>
    Private Function ChangeConfig99ConnectionByCode(Code As String) As Boolean
        Dim ProjectConfig = MultiCompanyConfigInfo.FindProyectConfig(Code, ConfigInfo.MultiCompanyGroup)

        If ProjectConfig.ProjectId <= 0 Then
            Throw New Exception(String.Format("La configuración de proyecto no contiene un Id de proyecto válido [{0}]", ProjectConfig.ProjectId))
        End If

        If Not ChangeConfig99Connection(ProjectConfig.ProjectId) Then
            Throw New Exception(String.Format("No se pudo cambiar la conexión al proyecto [{0}]", ProjectConfig.ProjectId))
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs three statements against the current SystemConnectionString. The first looks up the
    ''' supplier table name from the active block described as ESUPPLIER. The second and third build
    ''' and run an UPDATE that sets VALINTERNA to NULL on every row of that table. The result (rows
    ''' affected not zero) is not used by ImportSuppliers. Errors are rethrown with the method name.
    ''' </summary>
    Private Function ResetSupplierBookInfo() As Boolean
        Try
            Dim sql As New Text.StringBuilder
            sql.AppendLine("DECLARE @TAB_SUPPLIER VARCHAR(50) = (SELECT TAB_ENC FROM DBMAESTRA M INNER JOIN DBCONF_BLOQ B ON M.CVE_BLOQ = B.CVE_BLOQ WHERE B.ESTATUS = 'A' AND B.DES_BLOQ =  'ESUPPLIER')")
            sql.AppendLine("DECLARE @SQL NVARCHAR(200) = 'UPDATE ' + @TAB_SUPPLIER + ' SET VALINTERNA = NULL'")
            sql.AppendLine("EXEC(@SQL)")

            Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString) <> 0
        Catch ex As Exception
            Throw New Exception(String.Format("ResetSupplierBookInfo: {0}", ex.Message))
        End Try
    End Function
End Class
