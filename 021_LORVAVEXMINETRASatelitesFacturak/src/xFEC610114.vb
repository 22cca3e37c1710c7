' Runs an import session for XML fiscal documents (CFD) from a ribbon form: files are gathered
' into a DataTable, checked, imported one by one, reported by email and then saved as a session.
' Data enters through the file and folder pickers or through InitData's directory scan and lands
' in dtCFDIn. That table is owned by ImportCFDBAL and bound to the grid. Validate and Import both
' walk the grid through its focused row and write their results back into those same rows. Every
' ribbon handler shares the bEnableEvents flag as a reentrancy guard, and in AutoProcess mode
' errors are logged instead of shown. InitData must run before any handler that uses ImportCFDBAL
' or dtCFDIn, because it creates both.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.CHK_NET.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common

''' <summary>
''' Each ribbon handler follows the same pattern: it exits when bEnableEvents is False, clears the
''' flag, shows the wait cursor, and restores both in Finally. A click that arrives while another
''' handler is running is therefore ignored rather than nested. Handlers that chain into
''' SaveAndFinish through PerformClick set the flag back to True just around that call, because the
''' save handler checks the same flag.
''' </summary>
Public Class xFEC610114
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    Implements IShowOrHideSplashScreenManager

    ''' <summary>
    ''' Check-box selection helper over the validation grid view. It is created in Load after the
    ''' first InitData and cleared after every Eliminar click, so a selection never carries over to
    ''' the next delete.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Business object for the current session. InitData replaces it on every call, from Load and
    ''' from the Filtrar button. That also replaces the table, supplier data and progress table that
    ''' the rest of the form reads from it.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBALVilla
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' The same DataTable instance as ImportCFDBAL.ImportCFDXMLTable and the grid's data source.
    ''' Rows added by the file pickers are therefore seen by ImportCFDBAL and by the grid without
    ''' any copying.
    ''' </summary>
    Private dtCFDIn As DataTable

    ''' <summary>
    ''' Set only after SaveAndFinishSesion returns without an exception, and cleared by
    ''' EnableValidationButtons whenever the grid is empty. FormClosing reads it to decide whether a
    ''' save must run before the form closes.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Public field read after construction. InitData copies it into each new ImportCFDBAL, and
    ''' Validate uses it to decide whether valid XML and PDF files are copied into the FTP folder.
    ''' </summary>
    Public ActivarFTP As Boolean = False
    ''' <summary>
    ''' When True, Import counts every row in Total and lets every row into the import branch, not
    ''' only rows that pass IsValidForImport. Both handlers that set it also clear it in Finally.
    ''' </summary>
    Private Forzar As Boolean = False

    ''' <summary>
    ''' Position shown in the import wait form. Import resets it to 1 and raises it once for each
    ''' row that enters the import branch. The splash interface method reads it when it shows the
    ''' wait form again.
    ''' </summary>
    Private Counter As Integer = 1

    ''' <summary>
    ''' Number of rows Import expects to process: all rows of the bound table when Forzar is set,
    ''' otherwise only the rows whose IsValid is True. Example: 10 rows with 7 valid and no forcing
    ''' gives captions starting at "1 de 7".
    ''' </summary>
    Dim Total As Integer = 0
    Private isForCFDExt2FE As Boolean = False

    Private m_directorioBase As String

    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Private m_CFDImportStatus As eImportStatusCFD

    ''' <summary>
    ''' Indica si con True el formulario arancado para que el proceso de importación se desatendido y sólo pase datos al Event Viewer.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_AutoProcess As Boolean = False
    ''' <summary>
    ''' Input directory override read by InitData. An empty string makes InitData scan
    ''' gGeneralConfig.ImportInputDirectory instead.
    ''' </summary>
    Private m_Path As String = ""

    Public Property directorioBase As String
        Get
            Return m_directorioBase
        End Get
        Set(ByVal value As String)
            m_directorioBase = value
        End Set
    End Property
    ''' <summary>
    ''' Passed to the ImportCFDBAL constructor and also used as the selected index of the direction
    ''' combo. The enum's values must therefore run from zero in the same order as the names
    ''' Enum.GetNames returns.
    ''' </summary>
    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

    Public Property CFDImportStatus As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(ByVal value As eImportStatusCFD)
            m_CFDImportStatus = value
        End Set
    End Property

    Public Property AutoProcess As Boolean
        Set(ByVal value As Boolean)
            m_AutoProcess = value
        End Set
        Get
            Return m_AutoProcess
        End Get

    End Property

    Public Property Path As String
        Set(ByVal value As String)
            m_Path = value
        End Set
        Get
            Return m_Path
        End Get
    End Property


    ''' <summary>
    ''' Reached through IShowOrHideSplashScreenManager, which Import hands to ImportCFDBAL by
    ''' passing Me. Showing is skipped when the wait form is already visible, so repeated calls do
    ''' not stack forms. The caption is built from the Counter and Total that Import maintains, so a
    ''' reshown form still reports the current position, such as "Importando factura 4 de 9".
    ''' </summary>
    Sub ChangeShowOrHideSplashScreenManagerForImportProcess(Show As Boolean) Implements LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.IShowOrHideSplashScreenManager.ChangeShowOrHideSplashScreenManagerForImportProcess
        If Show Then
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Counter, Total))
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
            End If
        Else
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End If
    End Sub


    ''' <summary>
    ''' Once the grid has rows and the session is unsaved, closing always ends in a save click
    ''' unless the user answers No. The user is asked only when the bound table has pending changes
    ''' and the form is interactive, and No cancels the close. With AutoProcess, or with no pending
    ''' changes, the save runs without asking.
    ''' </summary>
    Private Sub xFEC610114_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Verifica si existen importaciones realizadas, y tambien si estan guardadas
        If Not SessionHasBeenSaved And XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            ' GetChanges returns Nothing when no row was added, modified or deleted since the last
            ' AcceptChanges, so the Nothing test must come before the row count.
            Dim dtCFDINChanges As System.Data.DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, System.Data.DataTable).GetChanges

            If Not (dtCFDINChanges Is Nothing) AndAlso dtCFDINChanges.Rows.Count > 0 Then
                If Not m_AutoProcess Then
                    If MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                ' PerformClick goes through SaveAndFinish's own bEnableEvents guard, so the save
                ' runs only if no other handler is in progress when the form closes.
                SaveAndFinishBarLargeButtonItem.PerformClick()
            Else
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' bStart makes the body run only on the first Load. InitData is called with index 0, the first
    ''' status name, and its Finally sets bEnableEvents back to True. That reset is what lets the
    ''' AutoStart PerformClick below get past the start handler's guard.
    ''' </summary>
    Private Sub xFEC610114_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not bStart Then Exit Sub
        bStart = False

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        FormNameBarStaticItem.Caption = Me.Name
        Try
            ImportCFD = New CLS_ImportCFD
            ' A Nothing result is acted on only in AutoProcess mode, where it closes the form.
            ' Interactive sessions go on without it, and the email steps in the start and validate
            ' handlers test it for Nothing before use.
            gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()

            'Llena combo de estatus
            For Each impStatusName In [Enum].GetNames(GetType(eImportStatusCFD))
                ComboBoxEditStatus.Properties.Items.Add(impStatusName)
            Next
            ComboBoxEditStatus.SelectedIndex = 0
            InitData(ComboBoxEditStatus.SelectedIndex)

            TempGridCheckMarksSelection = New GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)

            ' In unattended mode the whole session can be driven from here. With AutoStart set,
            ' the start click validates, imports, sends and saves, and then closes the form if
            ' CloseWhenFinish is set.
            If m_AutoProcess Then
                If Not gInterfaseBetaConfig Is Nothing Then
                    If gInterfaseBetaConfig.AutoStart Then StartProcessBarLargeButtonItem.PerformClick()
                Else
                    MessageBox.Show("No se ha configurado [Interfaz Recepcion].", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Close()
                End If
            End If
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("xFEC610012: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("xFEC610012.Load: {0}", ex.Message))
            End If
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen XML files to dtCFDIn without any duplicate check, so picking the same file
    ''' twice gives two rows. Names longer than 250 characters are shortened and apostrophes are
    ''' removed first, and the renamed path is the one stored.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Cargando archivo a validar...")
            Dim OpenFiles As String() = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
            For Each filePath As String In OpenFiles
                'Nombre Muy largo
                If filePath.Length > 250 Then
                    ' Keeps at least 150 characters, or the whole directory plus two characters if
                    ' that is longer, and then appends the last four characters of the original.
                    ' Example: a 300-character path in a 100-character directory becomes its first
                    ' 150 characters plus ".xml", 154 in all. If a file with the shorter name
                    ' already exists, the rename is skipped and the long name is kept.
                    Dim NewFileName = filePath.Substring(0, Math.Max(150, System.IO.Path.GetDirectoryName(filePath).Length + 2)) & filePath.Substring(filePath.Length - 4, 4)
                    If Not New System.IO.FileInfo(NewFileName).Exists Then
                        System.IO.File.Move(filePath, NewFileName)
                        filePath = NewFileName
                    End If
                End If

                ' File names are later placed between single quotes in DataTable filter
                ' expressions. The file is renamed on disk and the stored path follows it, so no
                ' apostrophe reaches those filters through the name.
                If filePath.Contains("'") Then
                    Dim oldName As String = My.Computer.FileSystem.GetName(filePath)
                    My.Computer.FileSystem.RenameFile(filePath, oldName.Replace("'", ""))
                    filePath = filePath.Replace("'", "")
                End If

                If Not String.IsNullOrEmpty(filePath) Then
                    Dim currentFile As New System.IO.FileInfo(filePath)
                    If currentFile.Exists() Then
                        Dim row As DataRow = dtCFDIn.NewRow
                        row("CFDFileName") = filePath
                        If dtCFDIn.Columns.Contains("FileName") Then row("FileName") = currentFile.Name
                        ' The XML text is kept in the row as CFDXMLString. Import uses it to
                        ' rewrite the file when the file cannot be loaded.
                        row("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(filePath, Nothing)
                        dtCFDIn.Rows.Add(row)
                    End If
                End If
            Next
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("SelectFileBarButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("SelectFileBarButtonItem_ItemClick.Load: {0}", ex.Message))
            End If
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Uses LoadFilesFromDirectory, which skips paths already in the table, unlike the single-file
    ''' picker.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim InputDirectory As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
            SetProgramMessage("Cargando los archivos del directorio especificado...")
            If Not String.IsNullOrEmpty(InputDirectory) Then LoadFilesFromDirectory(InputDirectory)
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            End If
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Unattended entry point. It works on ImportCFDBAL's table and calls ImportCFDBAL.ImportCFDs
    ''' instead of this form's Import loop. It then emails suppliers and the administrator as
    ''' configured, and saves through PerformClick.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            If Not ImportCFDBAL Is Nothing AndAlso
                ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso
                ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then

                SetProgramMessage("Validando los requerimientos del SAT...")
                Validate()

                SetProgramMessage("Intentando la importación de facturas...")
                ImportCFDBAL.ImportCFDs()

                If Not gInterfaseBetaConfig Is Nothing Then

                    If gInterfaseBetaConfig.SendResultsToSuppliers Then
                        SetProgramMessage("Enviando resultados a los proveedores...")
                        SendResponseToSuppliers(InteractiveMode:=False)
                    End If

                    If gInterfaseBetaConfig.SendResultEmail Then
                        SetProgramMessage("Enviando resultados al Administrador...")
                        SendReportToAdministrator(InteractiveMode:=False)
                    End If
                End If

                ' The save handler checks bEnableEvents, which this handler cleared on entry. The
                ' flag is raised only around PerformClick and cleared again, so the Finally below
                ' is what finally restores it.
                bEnableEvents = True
                'Se guarda automáticamente las importaciones
                SaveAndFinishBarLargeButtonItem.PerformClick()
                bEnableEvents = False
            End If

            ' This check sits outside the row-count test, so with CloseWhenFinish set the form
            ' closes even when there was nothing to import.
            If Not gInterfaseBetaConfig Is Nothing AndAlso gInterfaseBetaConfig.CloseWhenFinish Then
                Close()
            End If
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            End If
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Validates and imports with the form's own loop, then sends emails as configured, but does
    ''' not save the session. Saving is left to the save button or to FormClosing.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor
        Try
            If Not dtCFDIn Is Nothing AndAlso Not dtCFDIn.Rows.Count = 0 Then

                'Reubica el progesscontrol a la mitad del grid
                RelocateProgressControl()
                XtraProgressControl1.Visible = True

                SetProgramMessage("Validando los requerimientos del SAT...")
                Validate()

                SetProgramMessage("Intentando la importación de facturas...")
                Import()

                If Not gInterfaseBetaConfig Is Nothing Then
                    If gInterfaseBetaConfig.SendResultsToSuppliers Then
                        SetProgramMessage("Enviando resultados a los proveedores...")
                        SendResponseToSuppliers(InteractiveMode:=False)
                    End If
                    If gInterfaseBetaConfig.SendResultEmail Then
                        SetProgramMessage("Enviando resultados al Administrador...")
                        SendReportToAdministrator(InteractiveMode:=False)
                    End If
                End If

            Else
                If Not m_AutoProcess Then
                    MessageBox.Show("Primero debe especificar los archivos a validar.")
                End If
            End If
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Else
                MessageBox.Show(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            End If
        Finally
            XtraProgressControl1.Visible = False
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the validate button, but with Forzar set for the whole run so Import
    ''' accepts every row. It also ends by saving the session.
    ''' </summary>
    Private Sub ValForBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ValForBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            If dtCFDIn IsNot Nothing AndAlso
                dtCFDIn.Rows.Count > 0 Then

                RelocateProgressControl()
                XtraProgressControl1.Visible = True
                ' Forzar makes Import count and accept every row, not only valid ones. It is
                ' cleared in Finally, so a failed run does not force a later one.
                Forzar = True

                SetProgramMessage("Validando los requerimientos del SAT...")
                Validate()

                SetProgramMessage("Intentando la importación de facturas...")
                Import()

                If Not gInterfaseBetaConfig Is Nothing Then

                    If gInterfaseBetaConfig.SendResultsToSuppliers Then
                        SetProgramMessage("Enviando resultados a los proveedores...")
                        SendResponseToSuppliers(InteractiveMode:=False)
                    End If

                    If gInterfaseBetaConfig.SendResultEmail Then
                        SetProgramMessage("Enviando resultados al Administrador...")
                        SendReportToAdministrator(InteractiveMode:=False)
                    End If
                End If
                bEnableEvents = True
                'Se guarda automáticamente las importaciones
                SaveAndFinishBarLargeButtonItem.PerformClick()
                bEnableEvents = False

            Else
                If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los archivos a validar.")
            End If

        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("ValForBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("ValForBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            End If
        Finally
            Forzar = False
            XtraProgressControl1.Visible = False
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Imports without validating first, so rows keep whatever IsValid they already have. With
    ''' Forzar off, Total counts only rows already marked valid.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            If Not dtCFDIn Is Nothing AndAlso
                dtCFDIn.Rows.Count > 0 Then

                RelocateProgressControl()
                XtraProgressControl1.Visible = True

                SetProgramMessage("Importando documentos...")
                Import()

                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                If Not m_AutoProcess Then
                    MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los arcivos a validar")
            End If

        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            End If

        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the grid's table has at least one row with IsValid False, and then imports
    ''' with Forzar so those rows also go through the import branch. The data source is cast to
    ''' DataView, so the grid view must be bound through a view, as Import also assumes.
    ''' </summary>
    Private Sub ForzarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ForzarBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try

            If Not dtCFDIn Is Nothing AndAlso
                dtCFDIn.Rows.Count > 0 Then

                ' The filter "IsValid = False" does not match rows whose IsValid is DBNull, so
                ' rows that were never validated do not by themselves allow a forced import.
                If CType(XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView).Table.Select("IsValid = False").Length > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    SetProgramMessage("Forzando Importacion de documentos con error...")
                    Forzar = True
                    Import()

                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                    If Not m_AutoProcess Then
                        MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not m_AutoProcess Then MessageBox.Show("No hay archivos con error a importar.")
                End If
            Else
                If Not m_AutoProcess Then MessageBox.Show("Primero debe especificar los arcivos a validar")
            End If

        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            End If

        Finally
            Forzar = False
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads supplier data and calls ImportCFDBAL.Update before sending. Only the supplier send
    ''' reports its email count to the user; the administrator report runs in non-interactive mode.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor
        Try
            ImportCFDBAL.LoadSupplierInfo()
            ImportCFDBAL.Update()
            SendResponseToSuppliers(InteractiveMode:=True)

            SendReportToAdministrator(InteractiveMode:=False)
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            End If
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a CLS_Bitacora entry with id 99 before and after SaveAndFinishSesion, so when the
    ''' save throws only the start entry is recorded. SessionHasBeenSaved is set only when the save
    ''' returns normally.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Dim Bitacora As New CLS_Bitacora()

        Try
            SetProgramMessage("Guardando y terminando esta sesion...")
            Bitacora.PushBitacora(99, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Informativo, "INICIA: SaveAndFinishSesion")
            ImportCFDBAL.SaveAndFinishSesion()
            Bitacora.PushBitacora(99, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Informativo, "TERMINA: SaveAndFinishSesion")
            SessionHasBeenSaved = True
            If Not m_AutoProcess Then MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
            ' DoEvents lets the grid repaint after the refresh before the handler returns, as in
            ' the other long-running handlers.
            Application.DoEvents()
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            End If
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only while the status combo shows the Pendientes filter; any other filter just
    ''' refreshes the grid. DeleteInvalidSelection returns a count, and zero produces the hint to
    ''' save the session first. Unlike the other handlers, errors are shown in a message box even in
    ''' AutoProcess mode.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Eliminando registros...")
            If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 Then

                If ComboBoxEditStatus.EditValue = eImportStatusCFD.Pendientes.ToString Then
                    If ImportCFD.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then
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
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default

            ' Placed in Finally so the checked rows are cleared whether the delete succeeded,
            ' found nothing, or threw.
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Sub

    Private Sub ReportBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()

        Catch ex As Exception
            If Not m_AutoProcess Then MessageBox.Show(String.Format("ReportBarLargeButtonItem_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Validate reads this text directly for its service calls. ImportCFDBAL keeps the path it
    ''' received when InitData built it, so a new folder reaches ImportCFDBAL only after the next
    ''' Filtrar.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor
        Try
            ProcessedPathButtonEdit.Text = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
        Catch ex As Exception
            If Not m_AutoProcess Then MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")

            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebinding the grid changes which buttons apply, so button enablement is recomputed whenever
    ''' the data source changes.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(sender As Object, e As EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        EnableValidationButtons()
    End Sub

    Private Sub xFEC610114_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Rebuilds the session for the chosen status through InitData. The grid's rows are replaced
    ''' with the ones the new ImportCFDBAL loads. Deleting is allowed for every status except the
    ''' first.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(ComboBoxEditStatus.SelectedIndex)

        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub

    Private Sub PrintValidationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try
            XtraImportCFDGrid1.PrintRowValidation()
        Catch ex As Exception
            If Not m_AutoProcess Then MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")

            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' First enables the six buttons whenever the grid has rows, then narrows two of them using the
    ''' business object's table. The filter "IsValid = 0 or IsValid = 1" matches only rows whose
    ''' IsValid is not null, and Import needs at least one such row. SendResponse also needs the
    ''' FacturasRecibidas direction and a row whose Imported is not null.
    ''' </summary>
    Private Sub EnableValidationButtons()
        ValidateBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ImportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SendResponseBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ReportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SaveAndFinishBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ValForBarButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        If Not (ImportCFDBAL Is Nothing) AndAlso Not (ImportCFDBAL.ImportCFDXMLTable Is Nothing) Then
            Dim ValidRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = Not (ValidRows Is Nothing) AndAlso ValidRows.Length > 0

            Dim ImportedCFDRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            SendResponseBarLargeButtonItem.Enabled = CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas AndAlso Not (ImportedCFDRows Is Nothing) AndAlso ImportedCFDRows.Length > 0
        End If
        'Si el tamaño de la validacion es 0, Cambia el estatus de la variable 
        '  para que pregunte si desea guardar cuando salga
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then SessionHasBeenSaved = False

    End Sub

    ''' <summary>
    ''' Select with no filter returns every row, so SendEmail is True whenever the table has any
    ''' rows, and the question is asked only for an empty table in interactive mode. The send count
    ''' is reported only in InteractiveMode, which the automatic paths pass as False. Errors are
    ''' shown only outside AutoProcess mode and are otherwise dropped.
    ''' </summary>
    Private Sub SendResponseToSuppliers(InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            Dim ValidRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select
            Dim SendEmail As Boolean = False
            If Not (ValidRows Is Nothing) AndAlso ValidRows.Length > 0 Then
                SendEmail = True
            Else
                If Not m_AutoProcess AndAlso
                    MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then SendEmail = True
            End If

            If ((Not (ValidRows Is Nothing) AndAlso ValidRows.Length > 0) OrElse SendEmail) Then
                ' ImportCFD here is the form-level CLS_ImportCFD created in Load, not
                ' ImportCFDBAL. It receives the whole table and returns the number of emails sent.
                Dim CorreosEnviados As Integer = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CorreosEnviados > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", CorreosEnviados), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Uses the same gating as SendResponseToSuppliers: any row in the table means the report is
    ''' sent. The recipient comes from gInterfaseBetaConfig.EmailForResults, so a Nothing config
    ''' raises an exception that the catch below handles. In AutoProcess mode errors go to the
    ''' Windows Application event log under the source "Minetra" instead of a message box.
    ''' </summary>
    Private Sub SendReportToAdministrator(InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            Dim ValidedRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select
            Dim SendEmail As Boolean = False
            If Not (ValidedRows Is Nothing) AndAlso ValidedRows.Length > 0 Then
                SendEmail = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SendEmail = True
                End If
            End If

            If ((Not (ValidedRows Is Nothing) AndAlso ValidedRows.Length > 0) OrElse SendEmail) Then
                Dim CorreosEnviados As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CorreosEnviados > 0 Then
                        If Not m_AutoProcess Then MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", CorreosEnviados), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If Not m_AutoProcess Then MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                    End If
                End If
            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
            Else
                CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", System.Diagnostics.EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The 30-pixel offset centers a 60 by 60 area on the form, and forms that small or smaller
    ''' keep the old location. Example: an 800 by 600 form puts the control at (370, 270).
    ''' </summary>
    Sub RelocateProgressControl()
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            XtraProgressControl1.Location = New System.Drawing.Point((Me.Width / 2) - 30, (Me.Height / 2) - 30)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the session for status id Id. It refills the direction combo, loads the general
    ''' config once, creates a new ImportCFDBAL, binds its table to the grid, loads the input
    ''' directory, and rebinds the progress control. EnableValidationButtons runs first, so it still
    ''' sees the previous ImportCFDBAL, or Nothing on the first call.
    ''' </summary>
    Sub InitData(Id As Integer)
        Try
            EnableValidationButtons()
            Dim availableFilters As String() = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            'Llena ComboBox de Direccion de validación
            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each direction As String In availableFilters
                ImportDirectionComboBoxEdit.Properties.Items.Add(direction)
            Next
            ' The enum value is used directly as an item index, so the direction names must be
            ' listed in the same order as their values, starting at zero.
            ImportDirectionComboBoxEdit.SelectedIndex = CFDDirection

            SetProgramMessage("Se carga la configuración general...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            ' gGeneralConfig is loaded only once and then kept. The processed path is reset from
            ' ImportedDirectory on every InitData call, overwriting anything chosen in the text
            ' box.
            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory

            'Carga las variables globales de la sesión actual.
            SetProgramMessage("Cargando variables globales...")
            ImportCFDBAL = New CLS_ImportCFDBALVilla(Me.CFDDirection, ProcessedPathButtonEdit.Text, Id)
            ImportCFDBAL.ActivarFTP = Me.ActivarFTP
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable

            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn

            ' Path takes precedence over the configured input directory. When the chosen directory
            ' does not exist, no files are loaded and no error is raised.
            If IO.Directory.Exists(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory)) Then ImportCFDBAL.LoadFilesFromDirectory(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory))

            ' The old bindings point at the previous ImportCFDBAL's progress table. WinForms
            ' rejects a second binding on the same property, so the old ones are cleared before
            ' the new ones are added.
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            If m_AutoProcess Then
                SaveLog(String.Format("xFEC610012.InitData: {0}", ex.Message))
            Else
                MessageBox.Show(String.Format("xFEC610012.InitData: {0}", ex.Message))
            End If


        Finally
            SetProgramMessage("")
            ' This reset also applies when InitData runs inside Load or a guarded handler, so the
            ' caller's remaining steps run with events enabled.
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' ValidateXMLforWebService chooses between two modes. When it is off, ImportCFDBAL validates
    ''' the whole table in one call. When it is on, each row is sent to the service separately and
    ''' the result is merged back, and a failure marks only that row invalid while the walk
    ''' continues.
    ''' </summary>
    Sub Validate()

        'Reemplazo el stored por la validacion via proxy de WCF
        If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If Not gGeneralConfig.ValidateXMLforWebService Then
            ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
            Exit Sub
        End If

        Dim NewdtCFDIn As DataTable
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then 'Si el grid tiene registros

            Dim ServiceProxy As New CLS_FacturakServiceProxy
            ServiceProxy.ActiveService = ServiceProxy.FacturakServiceActive() 'Activar proxy

            ' The walk is driven by the grid's focus, so rows are processed in grid order.
            ' IsLastVisibleRow is read before MoveNext, so the last row is processed once and then
            ' the loop stops. Example: three visible rows give NumCFD 1, 2 and 3.
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst() 'Mueve al inicio
            SplashScreenManager1.ShowWaitForm() 'Muestra mensaje Cargando
            Try
            Dim GridIsLastVisibleRow As Boolean = False
            Dim NumCFD As Integer = 1
            While Not GridIsLastVisibleRow 'Va recorriendo el grid hasta la última línea
                Dim FocusedRow As System.Data.DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow()
                ' A focused row that yields Nothing, or one belonging to another table, is skipped
                ' but still counted in NumCFD.
                If Not FocusedRow Is Nothing AndAlso Not FocusedRow.Table Is Nothing AndAlso FocusedRow.Table Is dtCFDIn Then
                    SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}", NumCFD, XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                    SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                    ' Clone copies only the schema, so the service receives a one-row table with
                    ' dtCFDIn's columns. Null IsActive and CFDDirection values are replaced with
                    ' False, and the XML text is passed through EliminaCaracteresEspeciales before
                    ' it is sent.
                    Dim dtCFDINRow As DataTable = dtCFDIn.Clone    'regresa una tabla con la estructura de CFDINs
                    Dim CFDINRowClone As DataRow = dtCFDINRow.NewRow  'regresa una nueva fila
                    CFDINRowClone("num_doc") = FocusedRow("num_doc")
                    CFDINRowClone("CreationDate") = FocusedRow("CreationDate")
                    CFDINRowClone("CFDFileName") = FocusedRow("CFDFileName")
                    CFDINRowClone("FileName") = FocusedRow("FileName")
                    CFDINRowClone("CFDStruct") = FocusedRow("CFDStruct")
                    CFDINRowClone("OriginalString") = FocusedRow("OriginalString")
                    CFDINRowClone("Certificate") = FocusedRow("Certificate")
                    CFDINRowClone("Folios") = FocusedRow("Folios")
                    CFDINRowClone("DigitalSeal") = FocusedRow("DigitalSeal")
                    CFDINRowClone("BasicContent") = FocusedRow("BasicContent")
                    CFDINRowClone("IsValid") = FocusedRow("IsValid")
                    CFDINRowClone("ResultMessage") = FocusedRow("ResultMessage")
                    CFDINRowClone("Version") = FocusedRow("Version")
                    CFDINRowClone("Imported") = FocusedRow("Imported")
                    CFDINRowClone("InvoiceDate") = FocusedRow("InvoiceDate")
                    CFDINRowClone("EmisorRFC") = FocusedRow("EmisorRFC")
                    CFDINRowClone("EmisorRazonSocial") = FocusedRow("EmisorRazonSocial")
                    CFDINRowClone("EmisorEmail") = FocusedRow("EmisorEmail")
                    CFDINRowClone("ReceptorRFC") = FocusedRow("ReceptorRFC")
                    CFDINRowClone("ReceptorRazonSocial") = FocusedRow("ReceptorRazonSocial")
                    CFDINRowClone("Serie") = FocusedRow("Serie")
                    CFDINRowClone("Folio") = FocusedRow("Folio")
                    CFDINRowClone("UUID") = FocusedRow("UUID")
                    CFDINRowClone("TotalAmount") = FocusedRow("TotalAmount")
                    CFDINRowClone("Currency") = FocusedRow("Currency")
                    CFDINRowClone("IsResultSent") = FocusedRow("IsResultSent")
                    CFDINRowClone("IsActive") = IIf(Not IsDBNull(FocusedRow("IsActive")), FocusedRow("IsActive"), False)
                    CFDINRowClone("CFDDirection") = IIf(Not IsDBNull(FocusedRow("CFDDirection")), FocusedRow("CFDDirection"), False)
                    CFDINRowClone("CFDXMLString") = ImportCFDBAL.EliminaCaracteresEspeciales(FocusedRow("CFDXMLString"))
                    CFDINRowClone("Complemento") = FocusedRow("Complemento")

                    dtCFDINRow.Rows.Add(CFDINRowClone)

                    ' ValidarSoloEnSAT chooses between the two service calls. Both take the
                    ' direction and status indexes from the combos and the processed path from the
                    ' text box, so changing those controls before validating changes what is sent.
                    Try ' Revalidar antes de importar con el SAT
                        If gGeneralConfig.ValidarSoloEnSAT Then
                            NewdtCFDIn = ServiceProxy.ValidateSATRequirementsWebService(ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, ComboBoxEditStatus.SelectedIndex, dtCFDINRow)
                        Else
                            NewdtCFDIn = ServiceProxy.ValidateSATRequirementsDetallado(ImportDirectionComboBoxEdit.SelectedIndex, ProcessedPathButtonEdit.Text, ComboBoxEditStatus.SelectedIndex, dtCFDINRow)
                        End If

                        ' Copies the service's first result row onto every dtCFDIn row with the
                        ' same FileName, which includes FocusedRow because that row belongs to
                        ' dtCFDIn.
                        RefreshdtCFDIn(NewdtCFDIn, CFDINRowClone("FileName"))

                        Dim PDFName As String = ""

                        'Revisar si falta el PDF correspondiente al XML
                        PDFName = $"{IO.Path.Combine(IO.Path.GetDirectoryName(CFDINRowClone("CFDFileName")), IO.Path.GetFileNameWithoutExtension(CFDINRowClone("CFDFileName")))}.pdf"
                        If gGeneralConfig.IsPDFRequired AndAlso Not IO.File.Exists(PDFName) Then
                            FocusedRow.Item("IsValid") = False
                            FocusedRow.Item("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                        End If
                        ' Every revalidated row is reset to not imported and not sent, so a new
                        ' import and a new result email can follow.
                        FocusedRow("Imported") = 0
                        FocusedRow("IsResultSent") = DBNull.Value

                        ' Copies go to an FTP folder beside the XML, with one subfolder per issuer
                        ' RFC. Example: C:\in\F100.xml from issuer XYZ goes to
                        ' C:\in\FTP\XYZ\F100.XML, with the PDF copied next to it.
                        ' IsInsideDirectory blocks the copy when the RFC value resolves outside
                        ' the FTP folder or to that folder itself.
                        If FocusedRow.Item("IsValid") AndAlso ActivarFTP Then
                            Dim ValidateFile As String = FocusedRow("CFDFileName")
                            Dim FTPDirectory As String = IO.Path.Combine(IO.Path.GetDirectoryName(FocusedRow("CFDFileName")), "FTP")
                            Dim ValidateFileRFC As String = IO.Path.Combine(FTPDirectory, FocusedRow("EmisorRFC"))
                            If IsInsideDirectory(FTPDirectory, ValidateFileRFC) Then
                                CopyFileToDirectory(ValidateFile.ToUpper, ValidateFileRFC)

                                If IO.File.Exists(PDFName) Then
                                    CopyFileToDirectory(PDFName.ToUpper, ValidateFileRFC)
                                End If
                            End If
                        End If

                        Application.DoEvents()
                        XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    Catch ex As Exception
                        FocusedRow.Item("IsValid") = False
                        FocusedRow.Item("ResultMessage") = ex.Message
                        FocusedRow("Imported") = 0
                        FocusedRow("IsResultSent") = DBNull.Value
                    End Try
                End If

                GridIsLastVisibleRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                NumCFD += 1
            End While

            ' Runs only for this exact license serial. Rows addressed to the company's RFC are
            ' checked for a matching company name, with commas and periods removed from both
            ' sides. Example: "Alfa, S.A. de C.V." and "Alfa SA de CV" both become "Alfa SA de CV"
            ' and pass, while any other difference marks the row invalid and not imported. The
            ' check covers every row of dtCFDIn, not only the visible ones.
            If LORVAVEX.EVRERA.[GLOBAL].CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-XXXX" Then

                Dim CompaniaInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo
                For Each dRow As DataRow In dtCFDIn.Rows
                    If dRow("ReceptorRFC") = CompaniaInfo.Rfc Then
                        If dRow("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") <> CompaniaInfo.RazonSocial.Replace(",", "").Replace(".", "") Then
                            If dRow.Table.Columns.Contains("BasicContent") Then
                                dRow("BasicContent") = False
                            End If
                            dRow("IsValid") = False
                            dRow("ResultMessage") = "La Razon Social " + dRow("ReceptorRazonSocial") + " es diferente a " + CompaniaInfo.RazonSocial
                            dRow("Imported") = 0
                        End If
                    End If
                Next
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
            End If

            Finally
            ' Closing the wait form in Finally keeps it from staying on screen when the walk or
            ' the name check throws.
            SplashScreenManager1.CloseWaitForm() 'Oculta mensaje de cargando
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Imports the grid's rows one at a time in grid order. For each row it loads the document,
    ''' applies the IsValidForImport gate, imports, optionally posts accounting and sends to
    ''' Zalrevik, and then runs several follow-up steps whose errors are ignored. A failure in a
    ''' row's main steps marks that row with an "Importación:" message and moves on. Only failures
    ''' outside the row loop end the method, after the wait form is closed.
    ''' </summary>
    Private Sub Import()

        Try
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

            If gGeneralConfig Is Nothing Then gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion() 'Carga Configuración general
            Dim SerieBAL As New CLS_SerieBAL
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim SerieInfo As CLS_SerieInfo
            Dim VerifyStamp As Boolean = True
            Dim LicenseProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            ' LicenseServiceActive is called on every import, but GetProject only when
            ' IdZalrevikProject is above zero. Otherwise the Zalrevik connection string stays
            ' empty.
            LicenseProxy.LicenseServiceActive()
            Dim ZalrevikProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing

            Try
                ' A failing license-service lookup leaves ZalrevikProject as Nothing and the
                ' connection string empty, instead of stopping the import.
                If gGeneralConfig.IdZalrevikProject > 0 Then ZalrevikProject = LicenseProxy.GetProject(gGeneralConfig.IdZalrevikProject)
            Catch ex As Exception
                ZalrevikProject = Nothing
            End Try

            Dim ZalrevikConnectionString As String = String.Empty
            If Not ZalrevikProject Is Nothing Then
                ZalrevikConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(ZalrevikProject.EbookServer, ZalrevikProject.EbookUser, ZalrevikProject.EbookPassword, ZalrevikProject.EbookDatabase)
            End If

            Dim IsLastVisibleRow As Boolean = False

            Counter = 1
            ' The grid must be bound through a DataView. Total is counted on the view's whole
            ' table, not only on the rows the grid shows.
            Dim dv As DataView = CType(XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView)

            Total = 0
            If Forzar Then
                Total = dv.Table.Rows.Count
            Else
                Total = dv.Table.Select("IsValid = True").Length
            End If

            SplashScreenManager1.ShowWaitForm()

            ' Supplier info is loaded once per run, before any row is processed.
            ImportCFDBAL.LoadSupplierInfo()

            While Not IsLastVisibleRow

                Dim FocusedRow As System.Data.DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow()
                ' Counter advances only for rows that enter the import branch, so rows rejected by
                ' IsValidForImport leave the caption number unchanged.
                SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Counter, Total))
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                Dim FileName As String = FocusedRow("CFDFileName").ToString.Trim
                Dim Version As String = FocusedRow("Version").ToString.Trim
                Dim ComprobantePagoAmount As Integer = 0

                Try
                    Dim ComprobantePago As Object = Nothing
                    ' At most two attempts. When the first load throws and the row still holds its
                    ' XML text, the file is rewritten from CFDXMLString after
                    ' EliminaCaracteresEspeciales, and the load is tried again. If the second
                    ' attempt also throws, ComprobantePago stays Nothing and is passed to
                    ' IsValidForImport as is.
                    For i As Integer = 0 To 1
                        Try
                            ComprobantePago = ImportCFDBAL.LoadComprobante(FileName, Version)
                            Exit For
                        Catch ex As Exception
                            If Not (FocusedRow Is Nothing) AndAlso Not (String.IsNullOrEmpty(FocusedRow("CFDXMLString").ToString)) Then
                                CLS_FileAccess.WriteTextFile(FileName, ImportCFDBAL.EliminaCaracteresEspeciales(FocusedRow("CFDXMLString")))
                            End If
                        End Try
                    Next

                    ' Or, not OrElse, so IsValidForImport is always evaluated, even when Forzar
                    ' alone would let the row through. The form passes itself so the business
                    ' layer can show or hide the wait form through IShowOrHideSplashScreenManager.
                    If ImportCFDBAL.IsValidForImport(ComprobantePago, FocusedRow, ComprobantePagoAmount, Forzar, VerifyStamp, Me) Or Forzar Then
                        Try
                            Dim CompaniaInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo
                            ' If the file is missing, a file is written whose content is its own
                            ' path as UTF-8 text, so a file exists at FileName before ImportCFD is
                            ' called.
                            If Not IO.File.Exists(FileName) Then
                                CLS_FileAccess.WriteFile(FileName, New Text.UTF8Encoding().GetBytes(FileName))
                            End If
                            ' When ImportCFD returns False, the accounting, status and Zalrevik
                            ' steps are skipped. The follow-up steps below still run and Counter
                            ' still advances.
                            If ImportCFDBAL.ImportCFD(FileName, Version, FocusedRow, "1", VerifyStamp, Me) Then
                                SerieInfo = SerieBAL.GetSeriesBySerie(FocusedRow("Serie").ToString.Trim)
                                Try
                                    ' Automatic accounting applies only to issued invoices with
                                    ' CxCContabilizaAutomatica set. The series' operation type
                                    ' decides the entry: Ingreso posts an invoice with "F", Egreso
                                    ' posts a credit note with "N", and other types post nothing.
                                    ' Any error here, including a series that is not found,
                                    ' becomes a generic exception, so the row is marked as failed
                                    ' and is never set to Importado.
                                    If gGeneralConfig.CxCContabilizaAutomatica AndAlso Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                        Dim documentoResult As String = ""
                                        Dim CLS_Contabiliza As New CLS_ContabilizaBAL

                                        OperacionBAL.GetOperacionByFolioNumber(SerieInfo, FocusedRow("Folio").ToString.Trim)
                                        Dim IdLibro As Integer = SerieInfo.BookId
                                        Dim cFolio As String = FocusedRow("Folio").ToString.Trim
                                        Dim ObtenInfoFactura As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
                                        ObtenInfoFactura = CLS_Contabiliza.ObtenInfoFACTURA(SerieInfo.Serie, cFolio)
                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                            documentoResult = CLS_Contabiliza.ContabilizaFactura("F", ObtenInfoFactura)
                                            If Not m_AutoProcess Then MessageBox.Show("CxC Contabilización Factura: " & documentoResult, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If  ' ------------ POLIZA DE FACTURA ------
                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                            documentoResult = CLS_Contabiliza.ContabilizaNotaDeCredito("N", ObtenInfoFactura, Nothing, "")
                                            If Not m_AutoProcess Then MessageBox.Show("CxC Contabilización Nota de Crédito: " & documentoResult, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If ' ------------ POLIZA DE NOTA DE CREDITO ------
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("No fue posible contabilizar factura")
                                End Try
                                ' Reached only after accounting finished or was not needed, so
                                ' Importado with True marks rows whose import and accounting both
                                ' succeeded.
                                Dim VerificationStatus As Short = eImportStatusCFD.Importado
                                ImportCFDBAL.SetVerificationStatus(FocusedRow, VerificationStatus, True, "Documento importado correctamente")

                                ' Zalrevik sending needs a project id and
                                ' IsAutomaticSending2Zalrevik. ZalrevikConnectionString may still
                                ' be empty here when the project lookup failed, and it is passed
                                ' to the business layer unchanged.
                                If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso (gGeneralConfig.IsAutomaticSending2Zalrevik) Then
                                    ' A DBNull UUID or InvoiceDate makes these assignments throw,
                                    ' which sends the row to the failure catch before anything
                                    ' reaches Zalrevik.
                                    Dim UUID As String = FocusedRow("UUID")
                                    Dim InvoiceDate As Date = FocusedRow("InvoiceDate")
                                    'Envío automático de registros, ya insertados en la base de datos de Facturak a Zalrevik, vía Store Procedure.
                                    Dim ImportZalrevikBAL As New Business.Zalrevik.CLS_ImportationBAL(ZalrevikConnectionString)
                                    Dim ProccessMessage As String = String.Empty
                                    ' All three known directions call Start with the full file
                                    ' path. Any other direction leaves ProccessMessage empty, so
                                    ' only a space is appended to ResultMessage.
                                    Select Case Me.m_CFDDirection
                                        Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                            ProccessMessage = ImportZalrevikBAL.Start(FocusedRow("CFDFileName").ToString.Trim)
                                        Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                            ProccessMessage = ImportZalrevikBAL.Start(FocusedRow("CFDFileName").ToString.Trim)
                                            ' Only received documents are flagged IsInZalrevik,
                                            ' and only when Start returned an empty message.
                                            If String.IsNullOrEmpty(ProccessMessage) Then SetReceiptImportedToZalrevikByUUID(FocusedRow("UUID"))
                                        Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                            ProccessMessage = ImportZalrevikBAL.Start(FocusedRow("CFDFileName").ToString.Trim)
                                    End Select
                                    FocusedRow("ResultMessage") = FocusedRow("ResultMessage") & " " & ProccessMessage

                                    ' Cancellation is detected by the text *COMPROBANTE CANCELADO*
                                    ' anywhere in ResultMessage, compared in upper case, after the
                                    ' Zalrevik message has been appended.
                                    If FocusedRow("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                        'Se cancela primero en Zalrevik
                                        Dim CLS_Invoices As New CLS_Invoices
                                        CLS_Invoices.CancelarFacturaImportada(UUID, InvoiceDate)
                                        ' The Zalrevik cancellation and the gMaestra update run
                                        ' only when CancelarFacturaImportada reports a
                                        ' cancellation. The label passed to StartCancelacion
                                        ' follows the import direction.
                                        If CLS_Invoices.GetSeCancelo() Then
                                            Dim CLS_Interface2Zalrevik As New CLS_Interface2Zalrevik
                                            Select Case Me.m_CFDDirection
                                                Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                                    CLS_Interface2Zalrevik.StartCancelacion(UUID, ZalrevikConnectionString, SplashScreenManager1, "Clientes", 1)
                                                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                                    CLS_Interface2Zalrevik.StartCancelacion(UUID, ZalrevikConnectionString, SplashScreenManager1, "Proveedores", 1)
                                                Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                                    CLS_Interface2Zalrevik.StartCancelacion(UUID, ZalrevikConnectionString, SplashScreenManager1, "Recibos de Nómina", 1)
                                            End Select

                                            ' The matching gMaestra record is looked up by UUID in
                                            ' the Zalrevik database. If it is found with an ID
                                            ' above zero, it is saved as cancelled and logged
                                            ' under "Canceladas", with Serie and Folio forming the
                                            ' file name. Example: Serie A and Folio 15 give
                                            ' "A15.xml".
                                            Dim BllGobal As New Business.CLS_gMaestraBAL
                                            Dim EntidadgMaestra As New Entity.CLS_gMaestraInfo
                                            EntidadgMaestra = BllGobal.GetEntityObjectsByUUID(FocusedRow("UUID"), ZalrevikConnectionString)
                                            If Not (EntidadgMaestra Is Nothing) AndAlso EntidadgMaestra.ID > 0 Then
                                                'Actualizar 
                                                EntidadgMaestra.Cancelado = True
                                                EntidadgMaestra.Informacion = "Cancelado"
                                                BllGobal.Save(EntidadgMaestra, Nothing, Nothing, ZalrevikConnectionString)
                                                Business.CLS_BitacoraBAL.PushBitacora("Canceladas", $"{EntidadgMaestra.Serie}{EntidadgMaestra.Folio}.xml", "", 0, "Válido", EntidadgMaestra.Origen, "")
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                            ' Rethrowing with only the message loses the original exception type
                            ' and stack. The row-level catch then records the text against the
                            ' row.
                            Throw New Exception(ex.Message)
                        End Try

                        'Ejecución de Valinterna cuando esta activo el config de validacion interna.
                        Try
                            ' ValInterna is a 1-based position in the "ValInterna" procedure list,
                            ' and "0", "-1", empty or Nothing turn the step off. Example: "2" runs
                            ' "usp_" plus the name of the second list entry, with @NUMDOC set to
                            ' the row's NUM_DOC. A null @VAL becomes "0" before it is stored
                            ' through ImportCFDBAL.ValInterna.
                            If Not gGeneralConfig.ValInterna Is Nothing AndAlso
                                gGeneralConfig.ValInterna <> "0" AndAlso
                                gGeneralConfig.ValInterna <> "-1" AndAlso
                                gGeneralConfig.ValInterna <> "" Then

                                Dim lstProceduresDb As New List(Of CLS_ProceduresDbInfo)
                                lstProceduresDb = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL().GetEntityLists("ValInterna")

                                Dim param As New Hashtable
                                Dim pReturn As New Hashtable

                                param.Add("@NUMDOC", FocusedRow("NUM_DOC"))
                                pReturn.Add("@VAL", 0)

                                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_" & lstProceduresDb(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, param, pReturn, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString, 0)

                                Dim val As String
                                If IsDBNull(pReturn("@VAL")) Then
                                    val = "0"
                                Else
                                    val = pReturn("@VAL")
                                End If
                                ImportCFDBAL.ValInterna(val, FocusedRow("NUM_DOC"))
                            End If
                        Catch ex As Exception
                        End Try

                        'Interface para que tome con Valor Interno del Nuevo Horizonte
                        Try
                            ' Runs for every row that reached this point, whatever the ValInterna
                            ' setting; its errors are ignored like the other follow-up steps.
                            ImportCFDBAL.ValInternaNH(FocusedRow)
                        Catch ex As Exception
                        End Try


                        'ListasRFC
                        Try
                            ' The returned integers are joined with commas, so {3, 8} gives "3,8".
                            ' The result is stored against the row's NUM_DOC only when the
                            ' collection holds at least one entry.
                            Dim ListaNegra As Object = ImportCFDBAL.ListasRFC(FocusedRow("EmisorRFC"))
                            If Not ListaNegra Is Nothing AndAlso ListaNegra.Count > 0 Then
                                Dim SNListaN As String = ""
                                For Each i As Integer In ListaNegra
                                    SNListaN += IIf(SNListaN.Length = 0, "", ",") + i.ToString
                                Next
                                Try
                                    ImportCFDBAL.UpdInLista(SNListaN, FocusedRow("NUM_DOC"))
                                Catch ex As Exception
                                End Try

                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            Dim clsInvoices As New CLS_Invoices
                            ' Receives the row's current ResultMessage, which by now can hold the
                            ' import status text and the appended Zalrevik message.
                            clsInvoices.ValidarContraElSATSinMsj(FocusedRow("NUM_DOC"), FocusedRow("ResultMessage"))
                        Catch ex As Exception
                        End Try

                        'SET ESTATUS INICIAL
                        Try
                            Dim BAL As New BusinessLayer.CLS_ComprobanteBAL
                            ' The initial status is set on every row that entered the import
                            ' branch, forced rows included. A DBNull NUM_DOC makes the conversion
                            ' fail, and that error is ignored.
                            BAL.SetEstatusIni(Convert.ToInt32(FocusedRow("NUM_DOC")))
                        Catch ex As Exception
                        End Try

                        Counter += 1
                    End If

                Catch ex As Exception
                    ' A failure still passes eImportStatusCFD.Importado as the status, together
                    ' with False and the exception message prefixed by "Importación: ".
                    ImportCFDBAL.SetVerificationStatus(FocusedRow, eImportStatusCFD.Importado, False, String.Format("Importación: {0}", ex.Message))
                Finally
                    ' Read before MoveNext, so the row that was last when processed ends the loop.
                    ' This also runs for rows that failed.
                    IsLastVisibleRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    Application.DoEvents()
                    RefreshdtCFDIn(dv.Table, FileName)
                End Try
            End While

        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Throw
        End Try

        Try
            SplashScreenManager1.CloseWaitForm()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called only for received documents, after a Zalrevik send that returned an empty message.
    ''' When the UUID is not found, nothing is saved. Any error is rethrown with the method name,
    ''' which makes the current row a failed import.
    ''' </summary>
    Private Sub SetReceiptImportedToZalrevikByUUID(uuid As String)
        Try
            Dim BAL As New BusinessLayer.CLS_ComprobanteBAL
            Dim Comprobante As CLS_ComprobanteInfo = BAL.GetComprobante(uuid, "eFact_ReceivedCFD")
            If Not (Comprobante Is Nothing) Then
                Comprobante.IsInZalrevik = True
                BAL.Save(Comprobante, "eFact_ReceivedCFD")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row of dtCFDInRows onto every dtCFDIn row whose Filename equals FileName,
    ''' and a Nothing source does nothing. The value is placed between single quotes in the filter,
    ''' which depends on the loaders keeping apostrophes out of file names. When a match exists, the
    ''' source must have at least one row or Rows(0) throws. Complemento is copied only when the
    ''' source has that column.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, FileName As String)
        If Not dtCFDInRows Is Nothing Then
            For Each CFDINRow As DataRow In dtCFDIn.Select(String.Format("Filename = '{0}'", FileName))
                CFDINRow("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                CFDINRow("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                CFDINRow("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                CFDINRow("Folios") = dtCFDInRows.Rows(0)("Folios")
                CFDINRow("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                CFDINRow("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                CFDINRow("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                CFDINRow("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                CFDINRow("Version") = dtCFDInRows.Rows(0)("Version")
                CFDINRow("Imported") = dtCFDInRows.Rows(0)("Imported")
                CFDINRow("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                CFDINRow("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                CFDINRow("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                CFDINRow("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                CFDINRow("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                CFDINRow("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                CFDINRow("Serie") = dtCFDInRows.Rows(0)("Serie")
                CFDINRow("Folio") = dtCFDInRows.Rows(0)("Folio")
                CFDINRow("UUID") = dtCFDInRows.Rows(0)("UUID")
                CFDINRow("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                CFDINRow("Currency") = dtCFDInRows.Rows(0)("Currency")
                CFDINRow("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                CFDINRow("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                CFDINRow("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
                If dtCFDInRows.Columns.Contains("Complemento") Then CFDINRow("Complemento") = dtCFDInRows.Rows(0)("Complemento")
            Next
        End If
    End Sub

    Private Function MessageBoxControler(MessageString As String) As String
        Dim Ret As String = Nothing

        If Not m_AutoProcess Then

        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Adds every top-level *.xml file of the directory that is not already in the table by
    ''' CfdFileName, so loading the same directory twice adds nothing new. An empty or missing
    ''' directory throws. Every error is written to the console and rethrown with a fixed prefix,
    ''' and the wait form is closed in Finally.
    ''' </summary>
    Public Function LoadFilesFromDirectory(InputDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso System.IO.Directory.Exists(InputDirectory) Then
                ' With a three-character extension in the pattern, Directory.GetFiles on Windows
                ' also matches longer extensions that begin with .xml.
                Dim FileNames() As String = System.IO.Directory.GetFiles(InputDirectory, "*.xml")
                If Not (FileNames Is Nothing) AndAlso FileNames.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim CurrentFile As Integer = 1
                    For Each FileName As String In FileNames

                        ' Only the name part is checked here, unlike the single-file picker. The
                        ' new path is rebuilt from the directory and the cleaned name.
                        If My.Computer.FileSystem.GetName(FileName).Contains("'") Then
                            Dim oldName As String = My.Computer.FileSystem.GetName(FileName)
                            My.Computer.FileSystem.RenameFile(FileName, oldName.Replace("'", ""))
                            FileName = IO.Path.Combine(IO.Path.GetDirectoryName(FileName), oldName.Replace("'", ""))
                        End If

                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", CurrentFile, FileNames.Length))
                        SplashScreenManager1.SetWaitFormDescription(FileName & "...")
                        ' Doubling apostrophes escapes them inside the quoted filter value, which
                        ' still matters when the directory part of the path contains one.
                        Dim SearchString As String = String.Format("{0}='{1}'", "CfdFileName", FileName.Replace("'", "''"))
                        Dim FilteredRows() As DataRow = dtCFDIn.Select(SearchString)
                        If Not FilteredRows Is Nothing AndAlso FilteredRows.Length = 0 Then
                            Dim CurrentFileInfo As New System.IO.FileInfo(FileName)
                            If CurrentFileInfo.Exists() Then
                                Dim row As DataRow = dtCFDIn.NewRow
                                row("CfdFileName") = FileName
                                If dtCFDIn.Columns.Contains("FileName") Then row("FileName") = CurrentFileInfo.Name
                                row("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(CurrentFileInfo.FullName, Nothing)
                                dtCFDIn.Rows.Add(row)
                            End If
                        End If
                        CurrentFile += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End Try
    End Function

    ''' <summary>
    ''' Copies FileName into TargetDirectory, creating the directory if needed and replacing a file
    ''' of the same name there. Nothing happens when the target is empty, the source is missing, or
    ''' source and destination are the same path compared without case. Errors are rethrown with a
    ''' fixed prefix, and in Validate they mark the row invalid.
    ''' </summary>
    Sub CopyFileToDirectory(FileName As String, TargetDirectory As String)
        Try
            ' And, not AndAlso, so IO.File.Exists is evaluated even when the target is empty.
            If (Not String.IsNullOrEmpty(TargetDirectory)) And IO.File.Exists(FileName) Then
                Dim fInfo As New IO.FileInfo(FileName)
                If Not IO.Directory.Exists(TargetDirectory) Then IO.Directory.CreateDirectory(TargetDirectory)
                Dim DestionationFileName = IO.Path.Combine(TargetDirectory, fInfo.Name)
                If String.Compare(FileName, DestionationFileName, True) <> 0 Then
                    If IO.File.Exists(DestionationFileName) Then
                        ' File.Copy with two arguments throws when the destination exists, so the
                        ' old file is deleted first to let the copy replace it.
                        IO.File.Delete(DestionationFileName)
                    End If
                    IO.File.Copy(FileName, DestionationFileName)
                End If
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes both paths absolute and gives each exactly one trailing separator; the target must
    ''' then be strictly longer and start with the base, ignoring case. Example: base C:\in\FTP and
    ''' target C:\in\FTP\XYZ become C:\in\FTP\ and C:\in\FTP\XYZ\, giving True. A target of
    ''' C:\in\FTP\..\x resolves to C:\in\x\ and gives False, and the base itself gives False because
    ''' the lengths are equal. The separator also keeps C:\in\FTP2 from counting as inside
    ''' C:\in\FTP.
    ''' </summary>
    Private Function IsInsideDirectory(BaseDirectory As String, TargetDirectory As String) As Boolean
        Dim FullBase As String = IO.Path.GetFullPath(BaseDirectory).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim FullTarget As String = IO.Path.GetFullPath(TargetDirectory).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return FullTarget.Length > FullBase.Length AndAlso FullTarget.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Sends acknowledgements when there are rows whose Imported is 0 or 1; with none, it asks
    ''' first in interactive mode. A new CLS_ImportCFD does the sending, and any error is dropped
    ''' without a message.
    ''' </summary>
    Private Sub EviaAcuseAProveedores()
        Try
            SetProgramMessage("Enviando acuse a proveedores...")
            Dim ValidRows() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SendEmail As Boolean = False
            If Not (ValidRows Is Nothing) AndAlso ValidRows.Length > 0 Then
                SendEmail = True
            Else
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SendEmail = True
                End If
            End If

            If ((Not (ValidRows Is Nothing) AndAlso ValidRows.Length > 0) OrElse SendEmail) Then

                Dim AcuseImport As New CLS_ImportCFD
                AcuseImport.EnviaAcuseAProveedores(ImportCFDBAL.ImportCFDXMLTable)
            End If

        Catch ex As Exception

        End Try
    End Sub



    ''' <summary>
    ''' Appends one line to ValidaNetLog.txt in the process's current directory, creating the file
    ''' if needed. A failed write is ignored, so logging cannot raise a new error inside a handler's
    ''' catch.
    ''' </summary>
    Private Sub SaveLog(msg As String)
        Try
            IO.File.AppendAllLines("ValidaNetLog.txt", New String() {msg})
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds a folder path from EmpresasVILLAConfig.xml in the current directory. The first row of
    ''' ImportacionVillaCeroValidaNet whose RFC equals a fixed value supplies RutaFolder, and the
    ''' result is RutaFolder\Proyecto-&lt;project code&gt;-&lt;company RFC&gt;. Example: RutaFolder
    ''' D:\Datos, project P01 and RFC XYZ give D:\Datos\Proyecto-P01-XYZ. A missing file is first
    ''' created empty; a file with no tables shows a message and returns an empty string, and any
    ''' exception is swallowed.
    ''' </summary>
    Private Function getRuta() As String
        Dim dt As New DataTable
        Dim sPath As String
        Dim ds As DataSet
        Dim sFile As String = String.Empty

        Try
            'Verifica que exista sFile
            sFile = String.Format("{0}\EmpresasVILLAConfig.xml", System.Environment.CurrentDirectory)
            If Not System.IO.File.Exists(sFile) Then
                Dim sw As New IO.StreamWriter(sFile)
                sw.Close()
            End If
            Dim cia As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim ciaInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            ciaInfo = cia.GetCompaniaInfo
            ds = New DataSet
            ds.ReadXml(sFile)
            Dim project As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode 'Obtiene poryecto
            If Not (ds Is Nothing) AndAlso ds.Tables.Count > 0 Then
                If ds.Tables.Contains("ImportacionVillaCeroValidaNet") Then
                    Dim Rows() As DataRow = ds.Tables("ImportacionVillaCeroValidaNet").Select("RFC = 'AAA010101AAA'")

                    If Rows.Count > 0 Then
                        Return String.Format("{0}\Proyecto-{1}-{2}", Rows(0)("RutaFolder").ToString, project, ciaInfo.Rfc)
                    End If
                End If
            Else
                MessageBox.Show("El archivo no tiene registros en EmpresasVILLAConfig.xml ")
                Return ""
            End If
        Catch ex As Exception
        End Try


    End Function

End Class
