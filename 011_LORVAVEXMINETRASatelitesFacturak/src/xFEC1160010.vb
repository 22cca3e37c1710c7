' Loads supplier rows from Excel workbooks into a grid and saves each row as a supplier record in
' the database of the company named by its code column. A manual run goes from loading a file, to
' checking which grid columns have a field binding, to a background worker that calls
' ImportSuppliers. That worker writes a result into a hidden Message column of each row and
' marshals the write back to the UI thread. An automatic run does the same work synchronously for
' every workbook in the configured input directory, files each one into a processed or error
' subfolder, and closes the form. Both paths share the loaded configuration, the current supplier
' table and the global connection settings, which are switched once per company code before that
' code's rows are saved.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_MultiCompanyConfigInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor.CLS_TorlaTia_Info
Imports DevExpress.XtraGrid.Views.Grid

Public Class xFEC1160010

#Region "Properties"
    ''' <summary>
    ''' Import settings: input directory, first data row, key column and column-to-property
    ''' bindings. Reloaded on load and again after the configuration dialog closes.
    ''' </summary>
    Private ConfigInfo As CLS_TorlaTia_Info.GeneralConfig
    ''' <summary>
    ''' Maps a company code plus a group to a project id; read only by
    ''' ChangeConfig99ConnectionByCode.
    ''' </summary>
    Private MultiCompanyConfigInfo As CLS_MultiCompanyConfigInfo
    ''' <summary>
    ''' Built by LoadExcelFile from all sheets of the current workbook plus a Message column. It is
    ''' replaced on each load and handed to the worker as its argument.
    ''' </summary>
    Private dtSuppliers As DataTable
    ''' <summary>
    ''' Created in Load after the automatic run, so an automatic run never uses it; in manual mode
    ''' it runs ImportSuppliers off the UI thread.
    ''' </summary>
    Private ImportWorker As BackgroundWorker
    ''' <summary>
    ''' Path of the last workbook given to LoadExcelFile; used to name the file in the
    ''' missing-key-column error.
    ''' </summary>
    Private FileLoaded As String

    Private _IsAutomatic As Boolean
    ''' <summary>
    ''' Must be set before the form loads, because Load reads it once to start AutomaticImport.
    ''' While True, message boxes are suppressed and errors are logged or dropped.
    ''' </summary>
    Public Property IsAutomatic As Boolean
        Get
            Return _IsAutomatic
        End Get
        Set(value As Boolean)
            _IsAutomatic = value
        End Set
    End Property
#End Region

#Region "Form Events"
    Private Sub xFEC1160010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Configuration is loaded before VerifyBindingFields because that method reads
        ' ConfigInfo's binding list. In automatic mode any exception here is swallowed without a
        ' message.
        Try
            FormNameBarStaticItem.Caption = MyBase.Name


            'Cargar configuración
            ConfigInfo = CLS_TorlaTia_Info.LoadConfig()
            MultiCompanyConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig

            VerifyBindingFields()

            ' AutomaticImport runs to completion here, on the UI thread, and ends by closing the
            ' form before the worker below is set up.
            If IsAutomatic Then Me.AutomaticImport()

            'Configuración del BackgroundWorker para el proceso de Importación
            ImportWorker = New BackgroundWorker
            ' Cancellation and progress are enabled because the Import button doubles as a stop
            ' button and ProgressChanged drives the progress bar.
            With ImportWorker
                .WorkerSupportsCancellation = True
                .WorkerReportsProgress = True
                AddHandler .DoWork, AddressOf DoWork
                AddHandler .ProgressChanged, AddressOf ProgressChanged
                AddHandler .RunWorkerCompleted, AddressOf RunWorkerCompleted
            End With
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(xFEC1160010_Load)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

#End Region

#Region "Buttons Events"
    Private Sub CargarExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CargarExcelBarButtonItem.ItemClick
        ' Loading another file is refused while the worker runs, since LoadExcelFile would replace
        ' the table the worker is still writing messages into.
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' bEnableEvents acts as a reentrancy guard: each handler leaves at once while it is False
        ' and sets it back to True in Finally.
        If Not Me.bEnableEvents Then Exit Sub

        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Dim SplashScreenM As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), False, True)
        Try
            Dim ofd As New OpenFileDialog

            ' The dialog starts in the configured input directory only when that directory is set
            ' and exists; otherwise it keeps its default location.
            If ConfigInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ConfigInfo.InputDirectory) AndAlso Directory.Exists(ConfigInfo.InputDirectory) Then
                ofd.InitialDirectory = ConfigInfo.InputDirectory
            End If


            If ofd.ShowDialog() = DialogResult.OK Then
                SplashScreenM.ShowWaitForm()
                SplashScreenM.SetWaitFormCaption("Espere un momento...")
                SplashScreenM.SetWaitFormDescription("Cargando archivo de Excel")

                LoadExcelFile(ofd.FileName)
            End If
        Catch ex As Exception
            ' The wait form is closed before the message box so the message is not hidden behind
            ' it. Finally checks visibility again, so the form is not closed twice.
            If SplashScreenM.IsSplashFormVisible Then SplashScreenM.CloseWaitForm()
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(CargarExcelBarButtonItem_ItemClick)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            If SplashScreenM.IsSplashFormVisible Then SplashScreenM.CloseWaitForm()
            SplashScreenM.Dispose()
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub ImportarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportarBarButtonItem.ItemClick
        ' While busy in manual mode this button acts as the stop button. Confirming calls
        ' CancelAsync, which ImportSuppliers checks between companies and between rows.
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then
                If MessageBox.Show("El proceso se encuentra en ejecución. ¿Desea detenerlo?", "Detener", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ImportWorker.CancelAsync()
                End If
                Exit Sub
            End If
        End If

        If Not Me.bEnableEvents Then Exit Sub
        Me.bEnableEvents = False

        Try
            ' Covers both a table that was never built and one that has no rows, such as a
            ' workbook whose sheets all failed to load.
            If dtSuppliers Is Nothing OrElse Not dtSuppliers.Rows.Count > 0 Then
                If Not IsAutomatic Then MessageBox.Show("No hay registros a importar.", "Importación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim msg As String = Nothing

            ' VerifyBindingFields also re-shades the columns, so the user can see which columns
            ' will be left out before confirming.
            If VerifyBindingFields() Then
                msg = "¿Importar proveedores a la base de datos?"
            Else
                msg = $"Los campos No viculados no serán importados a la base de datos.{vbNewLine} ¿Continuar con la importación de proveedores?"
            End If

            ' In automatic mode no question is asked and the import proceeds as if confirmed.
            Dim dr As DialogResult = If(IsAutomatic, DialogResult.Yes, MessageBox.Show(msg, "Importación", MessageBoxButtons.YesNo, MessageBoxIcon.Question))

            If dr = DialogResult.Yes Then
                ' The table is passed as the worker argument. RunWorkerCompleted later restores
                ' the caption and image that are switched to the stop state here.
                ImportWorker.RunWorkerAsync(dtSuppliers)
                Me.ImportarBarButtonItem.LargeImageIndex = 0
                Me.ImportarBarButtonItem.Caption = "Detener"
            End If
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(ImportarBarButtonItem_ItemClick)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub ConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConfigBarButtonItem.ItemClick
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Not Me.bEnableEvents Then Exit Sub

        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            ' The dialog receives the current grid column names so bindings can be chosen from the
            ' loaded workbook's headers.
            Dim ColList As New List(Of String)

            For Each GC As DevExpress.XtraGrid.Columns.GridColumn In SuppliersGridView.Columns
                ColList.Add(GC.FieldName)
            Next

            Dim frmConfig As New xFEC1170010 With {.BindingFieldsList = ColList}

            frmConfig.ShowInTaskbar = False
            frmConfig.ShowDialog()
            frmConfig.Dispose()

            'Cargar configuración
            ConfigInfo = CLS_TorlaTia_Info.LoadConfig()
            MultiCompanyConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig

            ' Both configurations are reread after the dialog closes and the column shading is
            ' refreshed, so edited bindings apply to the next import without reloading the file.
            VerifyBindingFields()
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(ConfigBarButtonItem_ItemClick)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub
#End Region

#Region "GridControl Events"
    Private Sub SuppliersGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles SuppliersGridView.RowStyle
        Try
            ' Rows whose Message contains "Error", such as "Error al Importar: ...", get a
            ' red-to-bisque background. "No se encontró la clave de la empresa." does not contain
            ' that word, so it keeps the default style. Any failure reading the cell, including a
            ' row whose message is still unset, is swallowed and leaves the row unstyled.
            Dim RowMessage As String = CStr(SuppliersGridView.GetRowCellValue(e.RowHandle, "Message"))

            If RowMessage.Contains("Error") Then
                e.Appearance.BackColor = Color.FromArgb(255, 64, 57)
                e.Appearance.BackColor2 = Color.Bisque
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "BackgroundWorker Events"
    ''' <summary>
    ''' Runs on the worker thread. The Boolean from ImportSuppliers becomes e.Result, and an
    ''' exception it throws reaches RunWorkerCompleted as e.Error.
    ''' </summary>
    Sub DoWork(sender As Object, e As DoWorkEventArgs)
        e.Result = ImportSuppliers(e.Argument, sender, e)
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that started it, so the progress bar can be set
    ''' directly.
    ''' </summary>
    Sub ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Try
            ProgressBarControl1.EditValue = e.ProgressPercentage
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(ProgressChanged)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Error is checked before Cancelled, and the Import button is reset in Finally whichever way
    ''' the run ended.
    ''' </summary>
    Sub RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            If Not IsAutomatic Then
                If e.Error IsNot Nothing Then
                    MessageBox.Show(e.Error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If e.Cancelled Then
                        MessageBox.Show("Proceso cancelado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show($"{NameOf(RunWorkerCompleted)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            Me.ImportarBarButtonItem.LargeImageIndex = 1
            Me.ImportarBarButtonItem.Caption = "Importar"
        End Try
    End Sub
#End Region

#Region "Export & LookupGrid Events"
    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        ' Export is refused while the worker runs. Unlike the other handlers, its error message is
        ' shown even in automatic mode.
        If ImportWorker.IsBusy Then
            If Not IsAutomatic Then MessageBox.Show("El proceso ya se encuentra en ejecución. Espere a que finalice.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Not Me.bEnableEvents Then Exit Sub

        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(SuppliersGridControl)
        Catch ex As Exception
            MessageBox.Show($"{NameOf(ExportExcelBarButtonItem_ItemClick)}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' The tray icon is disposed on close so it does not remain in the notification area after an
    ''' automatic run.
    ''' </summary>
    Private Sub xFEC1160010_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        NotifyIcon1.Dispose()
    End Sub

    Public Delegate Sub DelSetMessage(CurrentRow As DataRow, Msg As String)
    ''' <summary>
    ''' ImportSuppliers calls this from the worker thread. Invoke runs it synchronously on the UI
    ''' thread because the row belongs to the table bound to the grid. A Nothing row is ignored.
    ''' </summary>
    Public Sub RowAddMessage(CurrentRow As DataRow, Msg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New DelSetMessage(AddressOf RowAddMessage), CurrentRow, Msg)
        Else
            If CurrentRow IsNot Nothing Then
                CurrentRow("Message") = Msg
            End If
        End If
    End Sub

    Public Delegate Sub DelFocusRowHandle(index As Integer)
    ''' <summary>
    ''' Uses the same Invoke pattern as RowAddMessage to move the grid focus to a row handle from
    ''' any thread.
    ''' </summary>
    Public Sub GridFocusRowHandle(index As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New DelFocusRowHandle(AddressOf GridFocusRowHandle), index)
        Else
            SuppliersGridView.FocusedRowHandle = index
        End If
    End Sub

    Public Delegate Sub DelGridRefresh()
    ''' <summary>
    ''' Uses the same Invoke pattern to refresh the grid control from any thread.
    ''' </summary>
    Public Sub GridRefresh()
        If Me.InvokeRequired Then
            Me.Invoke(New DelGridRefresh(AddressOf GridRefresh))
        Else
            SuppliersGridControl.Refresh()
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Shades each grid column except Message at alpha 127: gray when no binding's BindingFieldName
    ''' matches its field name, white when one does. Returns True only when every such column is
    ''' bound. For example, columns RFC, Nombre and Extra with bindings for RFC and Nombre return
    ''' False and gray out Extra. With no columns the result is True. Any exception is swallowed and
    ''' the function returns the default False.
    ''' </summary>
    Private Function VerifyBindingFields() As Boolean
        Try
            Dim retVal As Boolean = True
            Dim FoundedBinding As BindingField

            For Each GC As DevExpress.XtraGrid.Columns.GridColumn In SuppliersGridView.Columns
                If GC.FieldName = "Message" Then
                    Continue For
                End If

                FoundedBinding = ConfigInfo.BindingFieldsList.Find(Function(x) x.BindingFieldName = GC.FieldName)

                If FoundedBinding Is Nothing Then
                    GC.AppearanceCell.BackColor = Color.FromArgb(127, 190, 190, 190)
                    retVal = False
                Else
                    GC.AppearanceCell.BackColor = Color.FromArgb(127, Color.White)
                End If
            Next

            Return retVal
        Catch
        End Try
    End Function

    Private Sub AutomaticImport()
        Try
            ' The form is hidden and removed from the taskbar, so the run shows only through the
            ' tray icon balloons.
            Me.Visible = False
            Me.Hide()
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized

            NotifyIcon1.Visible = True
            NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            NotifyIcon1.BalloonTipText = "Iniciando proceso de importación."
            NotifyIcon1.ShowBalloonTip(3000)

            ' Each log call here has its own empty Catch, so a logging failure does not stop the
            ' run.
            Try
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNET.{MyBase.Name}({Me.Text}): {NameOf(AutomaticImport)}: {"Proceso iniciado."}")
            Catch
            End Try

            ' Without an input directory there is nothing to scan. The exception goes to the outer
            ' Catch, which logs it and shows the error balloon.
            If ConfigInfo Is Nothing OrElse String.IsNullOrWhiteSpace(ConfigInfo.InputDirectory) Then
                Throw New Exception("El directorio de entrada no está configurado.")
            End If

            Dim xFiles As New List(Of String)
            ' Directory.GetFiles with a three-character extension pattern such as *.xls also
            ' matches .xlsx files. The second list is therefore filtered with Except, ignoring
            ' case, so no workbook is loaded twice.
            xFiles.AddRange(Directory.GetFiles(ConfigInfo.InputDirectory, "*.xls", SearchOption.TopDirectoryOnly))
            xFiles.AddRange(Directory.GetFiles(ConfigInfo.InputDirectory, "*.xlsx", SearchOption.TopDirectoryOnly).Except(xFiles, StringComparer.OrdinalIgnoreCase))

            ' Both subfolders sit inside the input directory and are created only when first
            ' needed. TopDirectoryOnly keeps files already moved there out of later scans.
            Dim ProcessedFolder As String = Path.Combine(ConfigInfo.InputDirectory, "Procesados")
            Dim ErrorFolder As String = Path.Combine(ConfigInfo.InputDirectory, "Errores")

            If xFiles IsNot Nothing AndAlso xFiles.Count > 0 Then
                For Each CurrentExcel As String In xFiles
                    ' Each workbook has its own Try, so a bad file is logged and moved to Errores
                    ' while the loop continues with the next file.
                    Try
                        'Cargar el Excel y luego Importar
                        LoadExcelFile(CurrentExcel)

                        ' LoadExcelFile leaves dtSuppliers as Nothing when reading the sheets
                        ' fails; that case becomes a per-file error here.
                        If dtSuppliers Is Nothing Then
                            Throw New Exception($"No se cargó correctamente el archivo de Excel: {CurrentExcel}")
                        End If

                        'Importar Proveedores
                        If Not ImportSuppliers(dtSuppliers, Nothing, Nothing) Then
                            Throw New Exception($"No se encuentra vinculado el campo RFC en el archivo de Excel: {CurrentExcel}")
                        End If

                        Try
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNET.{MyBase.Name}({Me.Text}): {NameOf(AutomaticImport)}: {$"Archivo procesado correctamente: {CurrentExcel}"}")
                        Catch
                        End Try

                        'Mover el archivo procesado de Excel a la carpeta Procesados con la dataTable ya procesada

                        Try
                            If Not Directory.Exists(ProcessedFolder) Then Directory.CreateDirectory(ProcessedFolder)
                            Dim newFilePath As String = Path.Combine(ProcessedFolder, Path.GetFileName(CurrentExcel))

                            ' File.Move throws when the destination exists, so an older file with
                            ' the same name is deleted first and the newest copy is kept.
                            If File.Exists(newFilePath) Then
                                File.Delete(newFilePath)
                            End If

                            File.Move(CurrentExcel, newFilePath)

                            ' A second workbook is written beside the moved one, holding the table
                            ' with each row's Message. It is named, for example, "proveedores.xlsx
                            ' [yyyyMMddHHmmssfff][PROCESADO].xls". Failures while moving or
                            ' writing are swallowed, so the file still counts as processed.
                            newFilePath = Path.Combine(ProcessedFolder, $"{Path.GetFileName(CurrentExcel)} [{Now.ToString("yyyyMMddHHmmssfff")}][PROCESADO].xls")
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtSuppliers, newFilePath)
                        Catch
                        End Try
                    Catch ex As Exception
                        Try
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNET.{MyBase.Name}({Me.Text}): {NameOf(AutomaticImport)}: {ex.Message}")
                        Catch
                        End Try

                        'Mover el archivo con error a la carpeta de Errores

                        Try
                            ' Applies the same create-folder, delete-then-move step to files that
                            ' failed.
                            If Not Directory.Exists(ErrorFolder) Then Directory.CreateDirectory(ErrorFolder)
                            Dim newFilePath As String = Path.Combine(ErrorFolder, Path.GetFileName(CurrentExcel))

                            If File.Exists(newFilePath) Then
                                File.Delete(newFilePath)
                            End If

                            File.Move(CurrentExcel, newFilePath)
                        Catch
                        End Try
                    End Try
                Next
            End If

            Me.NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            Me.NotifyIcon1.BalloonTipText = "Proceso finalizado."
            Me.NotifyIcon1.ShowBalloonTip(3000)
        Catch ex As Exception
            Try
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNET.{MyBase.Name}({Me.Text}): {NameOf(AutomaticImport)}: {ex.Message}")
            Catch
            End Try

            Me.NotifyIcon1.BalloonTipTitle = "ValidaNet - Importación de Proveedores"
            Me.NotifyIcon1.BalloonTipText = "El proceso terminó con error."
            Me.NotifyIcon1.ShowBalloonTip(3000)
        Finally
            Try
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNET.{MyBase.Name}({Me.Text}): {NameOf(AutomaticImport)}: {"Proceso finalizado."}")
            Catch
            End Try

            ' The three-second pause lets the last balloon show before the icon is hidden. The
            ' form closes whether the run succeeded or failed.
            Threading.Thread.Sleep(3000)
            NotifyIcon1.Visible = False
            Me.Close()
        End Try
    End Sub

    Private Sub LoadExcelFile(FilePath As String)
        Try
            ' FileLoaded is recorded first so later errors can name the workbook.
            FileLoaded = FilePath
            ProgressBarControl1.EditValue = 0

            ' The previous table is disposed and replaced by an empty one before reading, so rows
            ' from an earlier workbook do not mix with the new one.
            If dtSuppliers IsNot Nothing Then
                dtSuppliers.Dispose()
            End If

            dtSuppliers = Nothing
            dtSuppliers = New DataTable

            Dim Ds As DataSet = LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataSet(FilePath)

            ' When the reader returns no tables, the grid keeps its old columns and data source
            ' and nothing more happens here.
            If Ds IsNot Nothing AndAlso Ds.Tables.Count > 0 Then
                ' Grid columns are cleared so the view rebuilds them from the new table's columns
                ' when it is bound.
                Me.SuppliersGridView.Columns.Clear()

                Try
                    For Each dt As DataTable In Ds.Tables
                        Try
                            Try

                                'Eliminar las filas vacías
                                Dim strFilter As String = String.Empty

                                ' The filter matches rows where every column is null or empty; for
                                ' columns A and B it reads "isnull([A],'')='' and
                                ' isnull([B],'')=''". Matching rows are deleted, and any error
                                ' while building or running the filter is ignored so the sheet
                                ' still loads.
                                For Each dc As DataColumn In dt.Columns
                                    If Not String.IsNullOrWhiteSpace(strFilter) Then
                                        strFilter &= " and "
                                    End If

                                    strFilter &= $"isnull([{dc.ColumnName}],'')=''"
                                Next

                                Dim drEmpties() As DataRow = dt.Select(strFilter)

                                If drEmpties IsNot Nothing AndAlso drEmpties.Count > 0 Then
                                    For Each drEmpty As DataRow In drEmpties
                                        drEmpty.Delete()
                                    Next
                                End If
                            Catch
                            End Try


                            ' A FirstRow of 1 or less keeps the reader's columns and rows as they
                            ' are.
                            Dim intFirstRow As Integer = 1

                            ' When FirstRow is above 1, the row at index FirstRow - 2 supplies the
                            ' column names; for FirstRow 3 that is index 1, and blank cells keep
                            ' the existing name. The following loop calls Delete on the first row
                            ' intFirstRow + 1 times, twice for FirstRow 3. A sheet with no columns
                            ' or rows is skipped.
                            If ConfigInfo IsNot Nothing AndAlso ConfigInfo.FirstRow > 1 Then
                                'Agregar las columnas del Documento Excel
                                intFirstRow = ConfigInfo.FirstRow - 2

                                Dim i As Integer = 0

                                If dt.Columns.Count > 0 AndAlso dt.Rows.Count > 0 Then
                                    Dim row As DataRow = dt.Rows(intFirstRow)

                                    For Each dc As DataColumn In dt.Columns
                                        If Not String.IsNullOrWhiteSpace(row.Item(i).ToString) Then
                                            dc.ColumnName = CStr(row.Item(i))
                                        End If

                                        i += 1
                                    Next

                                    For j As Integer = 0 To intFirstRow
                                        dt.Rows(0).Delete()
                                    Next
                                Else
                                    Continue For
                                End If


                            End If

                            ' Each sheet gets its own Message column before Merge, which matches
                            ' columns by name. Sheets with different headers therefore end up in
                            ' one table holding the union of their columns. A sheet that throws is
                            ' skipped silently.
                            dt.Columns.Add("Message", GetType(String))
                            dtSuppliers.Merge(dt)
                        Catch
                        End Try

                    Next
                Catch ex As Exception
                    ' On failure the partial table is discarded, so callers see dtSuppliers as
                    ' Nothing.
                    If Not IsAutomatic Then
                        MessageBox.Show($"Error al tratar de cargar un archivo de Excel: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.AppendToLogFile($"ValidaNet.xFEC1160010.LoadExcelFile: {ex.Message}")
                    End If

                    If dtSuppliers IsNot Nothing Then
                        dtSuppliers.Dispose()
                        dtSuppliers = Nothing
                    End If
                End Try

                ' In automatic mode the table is not bound to the grid, so binding and column
                ' fitting are skipped on the hidden form.
                If Not IsAutomatic Then
                    SuppliersGridControl.DataSource = dtSuppliers
                End If

                ' Message stays in the table to hold per-row results and drive RowStyle, but it is
                ' hidden from the view.
                Dim gd As DevExpress.XtraGrid.Columns.GridColumn = Me.SuppliersGridView.Columns.ColumnByFieldName("Message")
                If gd IsNot Nothing Then gd.Visible = False

                If Not IsAutomatic Then
                    SuppliersGridView.BestFitColumns()
                End If

                VerifyBindingFields()
            End If
        Catch ex As Exception
            ' Any error is rethrown with the method name as a prefix, and callers show or log it.
            Throw New Exception($"{NameOf(LoadExcelFile)}: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when no RFC column is bound and present; other problems throw with the
    ''' method name as a prefix. Worker and e are both Nothing in automatic mode. It collects the
    ''' distinct company codes, then for each code switches the connection and saves every row with
    ''' that code, writing a message to each row.
    ''' </summary>
    Private Function ImportSuppliers(ByRef dtDataSource As DataTable, Worker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Try
            If dtDataSource Is Nothing Then
                Throw New Exception($"No se recibió el parámetro correcto <{NameOf(dtDataSource)}>")
            End If

            If ConfigInfo Is Nothing Then
                Throw New Exception("No se ha cargado correctamente la configuración.")
            End If

            If String.IsNullOrWhiteSpace(ConfigInfo.CodeField) Then
                Throw New Exception("El campo que servirá como clave de compañia no está configurado.")
            End If

            ' The key column must exist under its exact configured name; otherwise the import
            ' stops before any row is touched.
            If Not dtDataSource.Columns.Contains(ConfigInfo.CodeField) Then
                Throw New Exception($"No existe el campo clave <{ConfigInfo.CodeField}> en el documento seleccionado: {FileLoaded}.")
            End If

            'Buscar si se encuentra vinculado el campo RFC
            Dim RfcBinding As BindingField = ConfigInfo.BindingFieldsList.Find(Function(x) x.FieldName = "RFC")
            ' The RFC column comes from the binding that targets the RFC property. It serves both
            ' as the lookup key for existing suppliers and as a value every row must have.
            Dim RfcField As String = Nothing

            If RfcBinding IsNot Nothing Then
                RfcField = If(dtDataSource.Columns.Contains(RfcBinding.BindingFieldName), RfcBinding.BindingFieldName, Nothing)
            End If

            If RfcField Is Nothing Then
                If Not IsAutomatic Then
                    MessageBox.Show("No se encuentra vinculado el campo RFC, este campo es requerido. Verifique el vínculo de este campo y que su archivo de Excel contenga esta columna.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' This returns False without throwing. AutomaticImport treats False as a failed
                ' file and moves the workbook to the error folder.
                Return False
            End If

            ' Codes are collected once each, in order of first appearance, so rows with codes A,
            ' B, A give two company passes. intCodeMission counts rows that have a code; rows
            ' without one get a message now and are never imported.
            Dim lstCurrentCodes As New List(Of String)
            Dim intCodeMission As Integer = 0

            For Each dr As DataRow In dtDataSource.Rows
                Dim CurrentCode = dr.Item(ConfigInfo.CodeField).ToString

                If Not String.IsNullOrWhiteSpace(CurrentCode) Then
                    If Not lstCurrentCodes.Contains(CurrentCode) Then
                        lstCurrentCodes.Add(CurrentCode)
                    End If
                    intCodeMission += 1
                Else
                    RowAddMessage(dr, "No se encontró la clave de la empresa.")
                End If
            Next

            ' Rows without a code count as already done, so progress starts above zero. Example:
            ' with 10 rows, 2 of them without a code, intTotal starts at 2, each step is 10, and
            ' the first saved row reports 30.
            Dim intTotal As Integer = dtDataSource.Rows.Count - intCodeMission
            Dim dblProgressStep As Double = If(dtDataSource.Rows.Count > 0, 100 / dtDataSource.Rows.Count, 0)

            For Each CurrentCode In lstCurrentCodes
                Try
                    If Worker IsNot Nothing Then
                        ' Cancellation is checked before each company and before each row, and
                        ' setting e.Cancel makes RunWorkerCompleted report Cancelled. Exit For in
                        ' the row loop leaves only that loop; the outer check stops the next
                        ' company.
                        If Worker.CancellationPending AndAlso e IsNot Nothing Then
                            e.Cancel = True
                            Exit For
                        End If
                    End If

                    ' This rewrites the shared GLOBAL.CONFIG connection strings for this company
                    ' code. BalSuppliers is created after it, once per code. When the switch
                    ' fails it throws, and the Catch below marks every row for the code.
                    If ChangeConfig99ConnectionByCode(CurrentCode) Then
                        ' Single quotes in the code are doubled, so a code such as O'N matches its
                        ' rows instead of breaking the filter expression.
                        Dim drCurrentRows As DataRow() = dtDataSource.Select($"isnull([{ConfigInfo.CodeField}],'') = '{CurrentCode.Replace("'", "''")}'")
                        Dim BalSuppliers As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL

                        For Each drRow As DataRow In drCurrentRows
                            If Worker IsNot Nothing Then
                                If Worker.CancellationPending AndAlso e IsNot Nothing Then
                                    e.Cancel = True
                                    Exit For
                                End If
                            End If

                            Try
                                ' Each row has its own Try, so a failed row gets an "Error al
                                ' Importar" message and the remaining rows continue.
                                If String.IsNullOrWhiteSpace(drRow.Item(RfcField).ToString) Then
                                    Throw New Exception("No se recibió el RFC")
                                End If

                                ' A supplier found by RFC is updated and its message gets "
                                ' (Actualizado)"; otherwise a new object is filled and saved.
                                Dim CurrentSupplier As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo = BalSuppliers.GetEntityObjectByRfc(drRow.Item(RfcField).ToString)
                                Dim strReturnMsg As String = String.Empty

                                If CurrentSupplier Is Nothing Then
                                    CurrentSupplier = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                                Else
                                    strReturnMsg = " (Actualizado)"
                                End If

                                ' ValInterna is set before the mapping loop, so a binding whose
                                ' FieldName is ValInterna would overwrite it.
                                CurrentSupplier.ValInterna = "MM"

                                'Setear la propiedades del proveedor
                                Dim supProperties() As PropertyInfo = GetType(LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo).GetProperties

                                ' Each public property except Id is matched to a binding by
                                ' FieldName. The value is copied only when the bound column exists
                                ' and the cell is not DBNull. SetValue receives the raw cell
                                ' value, so a type the property cannot accept throws and the row
                                ' is marked as an error.
                                For Each CurrentProperty As PropertyInfo In supProperties
                                    If ConfigInfo.BindingFieldsList Is Nothing Then Continue For
                                    If CurrentProperty.Name = "Id" Then Continue For

                                    Dim FoundedBinding As BindingField = ConfigInfo.BindingFieldsList.Find(Function(x) x.FieldName = CurrentProperty.Name)

                                    If FoundedBinding Is Nothing OrElse String.IsNullOrWhiteSpace(FoundedBinding.BindingFieldName) Then Continue For

                                    If drRow.Table.Columns.Contains(FoundedBinding.BindingFieldName) Then
                                        Dim ValueFromExcel As Object = drRow.Item(FoundedBinding.BindingFieldName)

                                        If ValueFromExcel Is Nothing OrElse ValueFromExcel.Equals(DBNull.Value) Then Continue For

                                        CurrentProperty.SetValue(CurrentSupplier, ValueFromExcel)
                                    End If
                                Next

                                BalSuppliers.Save(CurrentSupplier)
                                RowAddMessage(drRow, "Importado Ok" & strReturnMsg)
                            Catch ex As Exception
                                RowAddMessage(drRow, $"Error al Importar: {ex.Message}")
                            End Try

                            ' Progress advances for every row, whether it was saved or failed.
                            intTotal += 1

                            If Worker IsNot Nothing Then
                                Worker.ReportProgress(CInt(intTotal * dblProgressStep))
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' A failure in the connection switch or in creating the business object lands
                    ' here. It marks every row of that code as failed and still advances progress
                    ' for each one.
                    Dim drCurrentRows As DataRow() = dtDataSource.Select($"isnull([{ConfigInfo.CodeField}],'') = '{CurrentCode.Replace("'", "''")}'")

                    For Each drRow As DataRow In drCurrentRows
                        RowAddMessage(drRow, $"Error al Importar: {ex.Message}")

                        intTotal += 1
                        If Worker IsNot Nothing Then
                            Worker.ReportProgress(CInt(intTotal * dblProgressStep))
                        End If
                    Next
                End Try
            Next

            If Worker IsNot Nothing Then
                ' A final 100 leaves the bar full even when rows were skipped, for example when
                ' the run was cancelled partway.
                Worker.ReportProgress(100)
            End If

            Return True
        Catch ex As Exception
            Throw New Exception($"{NameOf(ImportSuppliers)}: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Loads the project from the local system store first and falls back to the license service.
    ''' On success it rewrites the project identity and three connection strings in the global
    ''' configuration, which later database calls read. Returns True only for a project whose Id is
    ''' above zero; a non-positive ProjectId, a missing project or any exception returns False.
    ''' </summary>
    Public Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
        Try
            If ProjectId > 0 Then
                Dim svc As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                svc.LicenseServiceActive()

                Dim prjLocal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                Dim prjInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = prjLocal.GetProjectFromSys(ProjectId)

                If prjInfo Is Nothing Then
                    prjInfo = svc.GetProject(ProjectId)
                End If

                If Not prjInfo Is Nothing AndAlso prjInfo.Id > 0 Then
                    With LORVAVEX.PROCNASA.GLOBAL.CONFIG
                        .ProjectName = prjInfo.ConfigurationName
                        .LicenseSerial = prjInfo.LicenseSerial
                        .LicenseObjectId = prjInfo.LicenseObjectId
                        .ProjectCode = CStr(prjInfo.Id)

                        .SystemConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(prjInfo.EbookServer, prjInfo.EbookUser, prjInfo.EbookPassword, prjInfo.EbookDatabase)
                        .EstuderConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(prjInfo.EstuderServer, prjInfo.EstuderUser, prjInfo.EstuderPassword, prjInfo.EstuderDatabase)
                        .PassConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(prjInfo.PasswordServer, prjInfo.PasswordUser, prjInfo.PasswordPassword, prjInfo.PasswordDatabase)

                        ' The alias settings point at the strings built above: SIST uses the
                        ' Estuder values, PASS the Password values and BOOK the Ebook values.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                    End With

                    Return True
                End If
            End If
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Finds the project for a company code within the configured multi-company group and switches
    ''' to it. Instead of returning False it throws a message carrying the project id, which
    ''' ImportSuppliers writes into that code's rows. Otherwise it returns True.
    ''' </summary>
    Private Function ChangeConfig99ConnectionByCode(Code As String) As Boolean
        Dim PjConfig As ProjectConfigInfo = MultiCompanyConfigInfo.FindProyectConfig(Code, ConfigInfo.MultiCompanyGroup)

        If PjConfig.ProjectId <= 0 Then
            Throw New Exception($"La configuración de proyecto no contiene un Id de proyecto válido [{PjConfig.ProjectId}]")
        End If

        If Not ChangeConfig99Connection(PjConfig.ProjectId) Then
            Throw New Exception($"No se pudo cambiar la conexión al proyecto [{PjConfig.ProjectId}]")
        End If

        Return True
    End Function
#End Region
End Class
