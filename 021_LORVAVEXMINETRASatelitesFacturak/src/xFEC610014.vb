' Windows form that gathers CFD XML invoice files into a table, validates them, imports them and
' saves the session. Validation runs either through the import business layer or row by row
' through a web service. Import can also post accounting, send documents to Zalrevik and mail
' results to suppliers and an administrator. dtCFDIn is the same table as
' ImportCFDBAL.ImportCFDXMLTable and is bound to the grid; InitData rebuilds both, so every later
' step depends on InitData having run. The handlers share bEnableEvents as a reentrancy guard:
' each runs only while it is True, clears it while working and restores it in Finally.
Imports System.IO
Imports CHK_NETWinForms.BusinessLayer
Imports CHK_NETWinForms.Xtra
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.Business

Public Class xFEC610014
    Implements LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.IShowOrHideSplashScreenManager

#Region "Variables Locales"

    ''' <summary>
    ''' Check-box selection over the validation grid view. Load builds it after InitData; the delete
    ''' handler passes it to DeleteInvalidSelection and clears it after every attempt.
    ''' </summary>
    Private TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Business object that owns the XML table, the progress table and the supplier data for the
    ''' session. InitData replaces it each time the status filter is applied, so the previous table
    ''' and progress table are dropped along with it.
    ''' </summary>
    Private ImportCFDBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' Same instance as ImportCFDBAL.ImportCFDXMLTable, assigned in InitData. The file pickers add
    ''' rows here, and Validate and Import update them in place, so the grid and the business layer
    ''' see the same data.
    ''' </summary>
    Private dtCFDIn As DataTable
    ''' <summary>
    ''' Set only after SaveAndFinishSesion returns without an exception. EnableValidationButtons
    ''' resets it when the grid is empty. FormClosing reads it to decide whether a save is needed
    ''' before the form closes.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Copied into ImportCFDBAL only inside InitData, so a change made later reaches the business
    ''' layer on the next InitData. Validate reads the form's own value to decide whether valid
    ''' files are copied to the FTP folder.
    ''' </summary>
    Public ActivarFTP As Boolean = False
    ''' <summary>
    ''' When True, Import counts every table row in Total and imports rows even when
    ''' IsValidForImport rejects them. The two handlers that set it clear it again in their Finally
    ''' blocks, so it never outlives one click.
    ''' </summary>
    Private Forzar As Boolean = False
    ''' <summary>
    ''' Counter and Total feed the wait-form caption, both inside Import and in
    ''' ChangeShowOrHideSplashScreenManagerForImportProcess. Import resets Counter to 1 and
    ''' recomputes Total before its loop, so the caption always reflects the current run.
    ''' </summary>
    Private Counter As Integer = 1
    Private Total As Int32 = 0
    Private isForCFDExt2FE As Boolean = False

#End Region


#Region "Propiedades"
    ''' <summary>
    ''' Backing fields for the direction and status properties. The direction must be set before
    ''' Load: InitData passes it to the business layer and selects the direction combo by its
    ''' integer value.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Private m_CFDImportStatus As eImportStatusCFD
    'Determine XML CFDs direction and import status
    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return Me.m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            Me.m_CFDDirection = value
        End Set
    End Property

    Public Property CFDImportStatus As eImportStatusCFD
        Get
            Return Me.m_CFDImportStatus
        End Get
        Set(ByVal value As eImportStatusCFD)
            Me.m_CFDImportStatus = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Load can start the whole process by itself and handlers write errors with SaveLog
    ''' instead of showing them. Most message boxes and questions are skipped, and FormClosing saves
    ''' without asking.
    ''' </summary>
    Private m_AutoProcess As Boolean = False
    Public Property AutoProcess As Boolean
        Get
            Return Me.m_AutoProcess
        End Get
        Set(ByVal value As Boolean)
            Me.m_AutoProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Input directory read by InitData. An empty string makes InitData fall back to
    ''' gGeneralConfig.ImportInputDirectory.
    ''' </summary>
    Private m_Path As String = ""
    Public Property Path As String
        Get
            Return m_Path
        End Get
        Set(ByVal value As String)
            m_Path = value
        End Set
    End Property

#End Region

#Region "Interface IShowOrHideSplashScreenManager"

    ''' <summary>
    ''' Shows or hides the SplashScreenManager declared in the Child GridForm
    ''' </summary>
    ''' <param name="Show"></param>
    ''' <remarks></remarks>
    Public Sub ChangeShowOrHideSplashScreenManagerForImportProcess(Show As Boolean) Implements Interfaces.IShowOrHideSplashScreenManager.ChangeShowOrHideSplashScreenManagerForImportProcess
        ' Import passes this form to the business-layer calls, which can toggle the wait form
        ' through this method. Showing only when hidden and closing only when visible keeps
        ' repeated calls harmless. The caption uses the Counter and Total left by Import, e.g.
        ' "Importando factura 3 de 10".
        If Show Then
            If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.ShowWaitForm()
                Me.SplashScreenManager1.SetWaitFormCaption($"Importando factura {Counter} de {Total}")
                Me.SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
            End If
        Else
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If

        End If
    End Sub

#End Region

#Region "Main Form Events"

    ''' <summary>
    ''' Saves pending work before the form closes. In interactive mode the user may cancel the close
    ''' instead.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Nothing is saved once the session was saved or when the grid has no rows.
        If Not Me.SessionHasBeenSaved Then
            If Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then

                ' GetChanges returns Nothing when no row was added, changed or deleted since the
                ' last AcceptChanges. That is why the Nothing check comes before the row count.
                Dim tempDataTable As DataTable = CType(Me.XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges
                If tempDataTable IsNot Nothing AndAlso tempDataTable.Rows.Count > 0 Then 'Si hay cambios pendientes
                    ' In auto mode, or after a Yes, the session is saved and the close goes ahead.
                    ' A No sets e.Cancel so the user can keep working.
                    If Not Me.m_AutoProcess Then
                        If MessageBox.Show($"La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {Me.SaveAndFinishBarLargeButtonItem.Caption}. ¿Desea guardar la sesion y salir?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                            Return
                        End If
                    End If
                    ' PerformClick does work only if bEnableEvents is True at this moment, because
                    ' the save handler checks that flag first.
                    Me.SaveAndFinishBarLargeButtonItem.PerformClick()
                Else
                    ' Without pending changes the save is still requested, so a form that has rows
                    ' runs the save step before closing.
                    Me.SaveAndFinishBarLargeButtonItem.PerformClick()
                End If

            End If

        End If

    End Sub

    Private Sub xFEC610014_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' bStart limits setup to the first Load. bEnableEvents is cleared so control events raised
        ' while the combos are filled do not run handlers.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Me.FormNameBarStaticItem.Caption = Me.Name

                Try
                    ' CLS_ImportCFD is used later for deleting selected rows and for mailing
                    ' suppliers.
                    Me.ImportCFD = New CLS_ImportCFD

                    ' The reception interface configuration decides later whether results are
                    ' mailed, whether the form closes when done and whether auto mode starts by
                    ' itself. It may come back Nothing, which several handlers check for.
                    gInterfaseBetaConfig = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfaseBetaConfigBAL).LoadConfiguration()

                    ' The status filter lists the enum names in value order. Its selected index is
                    ' later cast back to eImportStatusCFD, so index 0 is the first enum value.
                    Dim ImportStatus() As String = [Enum].GetNames(GetType(eImportStatusCFD))

                    For Each TipoImportStatus In ImportStatus
                        Me.ComboBoxEditStatus.Properties.Items.Add(TipoImportStatus)
                    Next

                    Me.ComboBoxEditStatus.SelectedIndex = 0

                    ' InitData's Finally sets bEnableEvents back to True. That is what lets the
                    ' StartProcess PerformClick below run its handler even though this method
                    ' cleared the flag at the start.
                    Me.InitData(Me.ComboBoxEditStatus.SelectedIndex)

                    ' Created after InitData so it attaches to the view that is already bound to
                    ' the new table.
                    Me.TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(Me.XtraImportCFDGrid1.ValidateFilesGridView)

                    ' Auto mode starts the pipeline only when the configuration exists and has
                    ' AutoStart on. Without a configuration, the absence is logged and the form
                    ' closes.
                    If m_AutoProcess Then 'Inicio Automático

                        If gInterfaseBetaConfig IsNot Nothing Then 'Si tiene configuración, es momento de poner en práctica lo que ahí se dispone
                            If gInterfaseBetaConfig.AutoStart Then
                                Me.StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            ' In auto mode, a missing reception interface configuration is logged
                            ' and the form closes.
                            SaveLog("No se ha configurado [Interfaz Recepcion].")
                            Me.Close()
                        End If
                    End If

                Catch ex As Exception
                    ' Errors are logged in auto mode and shown otherwise. The Finally re-enables
                    ' events and restores the cursor in both cases.
                    If m_AutoProcess Then
                        SaveLog($"xFEC610012: {ex.Message}")
                    Else
                        MessageBox.Show($"xFEC610012.Load: {ex.Message}")
                    End If

                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End If

    End Sub

    Private Sub FileBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Cargando archivo a validar...")

                ' Multi-select file picker limited to XML. Each returned path is cleaned up and
                ' added as a row.
                Dim File2Import() As String = WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)

                For Each file In File2Import

                    'Intento arreglar error de importación por nombre largo de archivo, si realmente encogendiendolo se recupera el archivo, se sigue con el proceso sino se sigue con el proceso normal
                    If file.Length > 250 Then
                        ' Paths over 250 characters are cut to their first max(150, directory
                        ' length + 2) characters plus the last four. For example, a 260-character
                        ' path in a 40-character folder keeps its first 150 characters plus
                        ' ".xml", giving 154. The +2 keeps the separator and at least one
                        ' character of the file name.
                        Dim ChangedFilName = file.Substring(0, Math.Max(150, System.IO.Path.GetDirectoryName(file).Length + 2)) + file.Substring(file.Length - 4, 4)
                        Dim checkFile As New FileInfo(ChangedFilName)
                        ' The move happens only when no file already has the shortened name.
                        ' Otherwise the long path is kept and processing continues with it.
                        If Not checkFile.Exists Then
                            System.IO.File.Move(file, ChangedFilName)
                            file = ChangedFilName
                        End If
                    End If

                    'Intento arreglar error de importación por caracter "'" en el nombre del archivo
                    If file.Contains("'") Then
                        ' RenameFile takes only the new name, so the file stays in its folder. The
                        ' path string then has its apostrophes removed so that it points at the
                        ' renamed file.
                        Dim oldFilName = My.Computer.FileSystem.GetName(file)
                        Dim NewFilName = oldFilName.Replace("'", "")
                        My.Computer.FileSystem.RenameFile(file, NewFilName)
                        file = file.Replace("'", "")
                    End If

                    ' Only paths that still name an existing file after the renames become rows.
                    If Not String.IsNullOrEmpty(file) Then

                        Dim fi As New FileInfo(file)
                        If fi.Exists Then
                            ' Unlike LoadFilesFromDirectory, no check is made here for a row that
                            ' already holds the same path, so picking a file twice adds two rows.
                            Dim drNew As DataRow = dtCFDIn.NewRow
                            drNew("CFDFileName") = file

                            ' FileName is filled only when the table defines that column.
                            ' RefreshdtCFDIn later finds rows by it.
                            If dtCFDIn.Columns.Contains("FileName") Then
                                drNew("FileName") = fi.Name
                            End If

                            ' The raw XML text is stored in the row. Validate and Import can
                            ' rewrite the file from it when the file cannot be loaded.
                            drNew("CFDXMLString") = Interfaces.CLS_ImportCFDBAL.ReadTextFile(file, Nothing)

                            dtCFDIn.Rows.Add(drNew)

                        End If

                    End If
                Next

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"SelectFileBarButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"SelectFileBarButtonItem_ItemClick.Load: {ex.Message}")
                End If
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If

    End Sub

    Private Sub DirectoryBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' An empty or null path from SelectPath leaves the table untouched.
                Dim DirectoryPath As String = WinForms.Common.Classes.CLS_Directory.SelectPath()
                Me.SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(DirectoryPath) Then
                    ' Rows are added to dtCFDIn, and paths already present are skipped. Errors
                    ' arrive here prefixed by LoadFilesFromDirectory and are logged or shown.
                    Me.LoadFilesFromDirectory(DirectoryPath)
                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"DirectoryBarButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"DirectoryBarButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Se realizan las validaciones, se importan los archivos, y por ultimo se envia respuesta a los proveedores
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        ' Pipeline used by auto start: validate, run the business layer's bulk ImportCFDs,
        ' optionally mail suppliers and the administrator, then save. The form's own row-by-row
        ' Import is not used on this path. Nothing is processed when the business table is missing
        ' or empty.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.ImportCFDBAL IsNot Nothing Then
                    If Me.ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso Me.ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then

                        Me.SetProgramMessage("Validando los requerimientos del SAT...")
                        ' Validate chooses between business-layer and web-service validation
                        ' according to the general configuration.
                        Me.Validate()

                        Me.SetProgramMessage("Intentando la importación de facturas...")
                        ' ImportCFDs works on the business layer's table. This form's Import, with
                        ' its per-row accounting and Zalrevik steps, is not called on this path.
                        Me.ImportCFDBAL.ImportCFDs()

                        ' Each mailing step is skipped when its configuration flag is off. With no
                        ' configuration at all, both are skipped.
                        If gInterfaseBetaConfig IsNot Nothing Then 'Si tiene configuración, es momento de poner en práctica lo que ahí se dispone

                            If gInterfaseBetaConfig.SendResultsToSuppliers Then
                                Me.SetProgramMessage("Enviando resultados a los proveedores...")
                                Me.SendResponseToSuppliers(False)
                            End If

                            If gInterfaseBetaConfig.SendResultEmail Then
                                Me.SetProgramMessage("Enviando resultados al Administrador...")
                                Me.SendReportToAdministrator(False)
                            End If

                        End If

                        ' bEnableEvents is set True just long enough for the save handler's guard
                        ' to pass. It is then cleared again so the Finally below restores it in
                        ' the usual way.
                        Me.bEnableEvents = True
                        Me.SaveAndFinishBarLargeButtonItem.PerformClick()
                        Me.bEnableEvents = False

                    End If
                End If
                ' Close is requested even when no rows were processed. FormClosing then saves only
                ' if the session is unsaved and the grid has rows.
                If gInterfaseBetaConfig IsNot Nothing Then
                    If gInterfaseBetaConfig.CloseWhenFinish Then 'Si tiene la configuración de cerrar al terminar
                        Me.Close()
                    End If
                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"StartProcessBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"StartProcessBarLargeButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Validate, row-by-row Import and optional mailing, without saving. The session stays unsaved,
    ''' so closing later leads through FormClosing's save step.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.dtCFDIn IsNot Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    ' The progress control is centred and shown before the long steps start. The
                    ' Finally hides it again.
                    Me.RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    ' Validation must run before Import, because Import's Total and
                    ' IsValidForImport depend on the IsValid values it writes.
                    Me.Validate()

                    Me.SetProgramMessage("Intentando la importación de facturas...")
                    ' Import throws only for errors outside its per-row handling. Those land in
                    ' this handler's Catch, and the mailing steps below are then skipped.
                    Me.Import()

                    If gInterfaseBetaConfig IsNot Nothing Then 'Si tiene configuración, es momento de poner en práctica lo que ahí se dispone

                        If gInterfaseBetaConfig.SendResultsToSuppliers Then
                            Me.SetProgramMessage("Enviando resultados a los proveedores...")
                            Me.SendResponseToSuppliers(False)
                        End If

                        If gInterfaseBetaConfig.SendResultEmail Then
                            Me.SetProgramMessage("Enviando resultados al Administrador...")
                            Me.SendReportToAdministrator(False)
                        End If

                    End If

                Else
                    If Not Me.m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"ValidateBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
                Else
                    MessageBox.Show($"ValidateBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
                End If

            Finally
                ' Hidden again whether or not the steps succeeded.
                Me.XtraProgressControl1.Visible = False
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same as the validate button but with Forzar on, so Import's Total covers every row and
    ''' rejected rows are still imported. The session is then saved.
    ''' </summary>
    Private Sub ValForBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValForBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.dtCFDIn IsNot Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    Me.RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    ' Validate does not read Forzar. It is set here for Import.
                    Me.Forzar = True
                    Me.SetProgramMessage("Validando los requerimientos del SAT...")
                    Me.Validate()

                    Me.SetProgramMessage("Intentando la importación de facturas...")
                    Me.Import()

                    If gInterfaseBetaConfig IsNot Nothing Then 'Si tiene configuración, es momento de poner en práctica lo que ahí se dispone

                        If gInterfaseBetaConfig.SendResultsToSuppliers Then
                            Me.SetProgramMessage("Enviando resultados a los proveedores...")
                            Me.SendResponseToSuppliers(False)
                        End If

                        If gInterfaseBetaConfig.SendResultEmail Then
                            Me.SetProgramMessage("Enviando resultados al Administrador...")
                            Me.SendReportToAdministrator(False)
                        End If

                    End If
                    ' The guard flag is raised briefly so the save handler runs, then lowered
                    ' until the Finally.
                    Me.bEnableEvents = True
                    Me.SaveAndFinishBarLargeButtonItem.PerformClick()
                    Me.bEnableEvents = False
                Else
                    If Not Me.m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"ValForBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"ValForBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
                End If

            Finally
                ' Forzar is cleared even after an error, so a later plain import is not forced.
                Me.Forzar = False
                Me.XtraProgressControl1.Visible = False
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Imports without validating again. It relies on IsValid values left by an earlier validation
    ''' to decide Total and which rows pass.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.dtCFDIn IsNot Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    Me.RelocateProgressControl()
                    Me.XtraProgressControl1.Visible = True
                    Me.SetProgramMessage("Importando documentos...")
                    Me.Import()
                    ' The grid is refreshed so statuses written by Import become visible.
                    Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    If Not m_AutoProcess Then
                        MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    If Not Me.m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If

                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                ' Import closes the wait form itself, but an exception on the way may leave it
                ' open. It is closed here if it is still visible.
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Forced import, offered only when at least one row failed validation. Every row is counted
    ''' and processed, not only the failed ones.
    ''' </summary>
    Private Sub ForzarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ForzarBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.dtCFDIn IsNot Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then
                    ' Counts rows whose IsValid is False across the whole table behind the grid
                    ' view, regardless of any grid filter. Rows with a null IsValid do not match.
                    Dim datosFiltrados As System.Data.DataRow() = CType(Me.XtraImportCFDGrid1.ValidateFilesGridView.DataSource, System.Data.DataView).Table.Select("IsValid = False")
                    If datosFiltrados.Length > 0 Then
                        Me.RelocateProgressControl()
                        Me.XtraProgressControl1.Visible = True
                        Me.SetProgramMessage("Forzando Importacion de documentos con error...")
                        Me.Forzar = True
                        ' With Forzar on, Import sets Total to the full row count and imports rows
                        ' even when IsValidForImport rejects them.
                        Me.Import()
                        Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                        If Not m_AutoProcess Then
                            MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not Me.m_AutoProcess Then
                            MessageBox.Show("No hay archivos con error a importar.")
                        End If
                    End If
                Else
                    If Not Me.m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If

                End If

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"ImportBarLargeButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                ' Cleared even after an error, so a later import is not forced.
                Me.Forzar = False
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Supplier data is reloaded and Update is called before mailing. Only the supplier mailing
    ''' reports its count to the user, because it runs with InteractiveMode True.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.ImportCFDBAL.LoadSupplierInfo()
                Me.ImportCFDBAL.Update()

                Me.SendResponseToSuppliers(True)
                Me.SendReportToAdministrator(False)

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"SendResponseBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"SendResponseBarLargeButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' Bitacora writes entries with code 99 around the save step.
            Dim Bitacora As New CLS_Bitacora

            Try
                Me.SetProgramMessage("Guardando y terminando esta sesion...")
                ' The entries before and after SaveAndFinishSesion bracket the save. If the save
                ' throws, only the start entry is written and SessionHasBeenSaved stays False.
                Bitacora.PushBitacora(99, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Otros, "INICIA: SaveAndFinishSesion")
                'SE guarda y termina la sesion actual
                Me.ImportCFDBAL.SaveAndFinishSesion()
                Bitacora.PushBitacora(99, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Otros, "TERMINA: SaveAndFinishSesion")
                Me.SessionHasBeenSaved = True
                If Not m_AutoProcess Then
                    MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                ' DoEvents lets the grid repaint before the handler returns.
                Application.DoEvents()

            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog($"StartProcessBarLargeButtonItem_ItemClick: {ex.Message}")
                Else
                    MessageBox.Show($"SaveAndFinishBarLargeButtonItem_ItemClick: {ex.Message}{vbCrLf}{ex.StackTrace}")
                End If

            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the checked rows, but only while the grid is filtered to the error status.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Eliminando registros...")
                If Me.dtCFDIn IsNot Nothing AndAlso Me.dtCFDIn.Rows.Count > 0 Then

                    ' Deletion is attempted only while the status filter shows ConError. Under any
                    ' other filter the handler just refreshes the grid.
                    If Me.ComboBoxEditStatus.EditValue = eImportStatusCFD.ConError.ToString Then
                        ' Returns how many selected rows were deleted. Zero leads to the hint to
                        ' save the session first.
                        Dim Eliminados As Int32 = Me.ImportCFD.DeleteInvalidSelection(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1)
                        If Eliminados > 0 Then
                            If Not m_AutoProcess Then
                                MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            If Not m_AutoProcess Then
                                MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If

                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()

            Catch ex As Exception
                ' Unlike the other handlers, this one shows the error box even in auto mode.
                MessageBox.Show($"EliminarBarLargeButtonItem_ItemClick: {ex.Message}")

            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' The check marks are cleared after every attempt, successful or not.
                Me.TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ReportBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Opens the grid control's print preview of the current rows.
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()

            Catch ex As Exception
                If Not m_AutoProcess Then
                    MessageBox.Show($"ReportBarLargeButtonItem_ItemClick: {ex.Message}")
                End If

            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If


    End Sub

    ''' <summary>
    ''' The chosen directory is shown in the box. The business layer took its processed path in
    ''' InitData, so it sees the new value only after the next InitData. Validate reads the box
    ''' directly for the web-service call.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.ProcessedPathButtonEdit.Text = WinForms.Common.Classes.CLS_Directory.SelectPath()

            Catch ex As Exception
                If Not Me.m_AutoProcess Then
                    MessageBox.Show($"ProcessedPathButtonEdit_ButtonClick: {ex.Message}")
                End If
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Internal Events"

    ''' <summary>
    ''' Re-evaluates the toolbar whenever the grid control raises DataSourceChanged.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(sender As System.Object, e As System.EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        Me.EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Keeps the progress control centred after the user finishes resizing.
    ''' </summary>
    Private Sub xFEC610014_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Me.RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Rebuilds the business layer for the chosen status. Delete is enabled for every status except
    ''' the first enum value, and the delete handler still acts only under ConError.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        Me.InitData(Me.ComboBoxEditStatus.SelectedIndex)
        If Me.ComboBoxEditStatus.SelectedIndex = 0 Then
            Me.EliminarBarLargeButtonItem.Enabled = False
        Else
            Me.EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Prints the validation detail for the grid's rows. Errors are shown unless in auto mode.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.XtraImportCFDGrid1.PrintRowValidation()
            Catch ex As Exception
                If Not Me.m_AutoProcess Then
                    MessageBox.Show(ex.Message)
                End If
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

#Region "Private and Friend Methods"

    ''' <summary>
    ''' Enables the toolbar from the grid's data row count. It then narrows Import and SendResponse
    ''' using the values in the business table.
    ''' </summary>
    Private Sub EnableValidationButtons()
        Me.ValidateBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        Me.ImportBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        Me.SendResponseBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        Me.ReportBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        Me.SaveAndFinishBarLargeButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        Me.ValForBarButtonItem.Enabled = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        If Me.ImportCFDBAL IsNot Nothing AndAlso Me.ImportCFDBAL.ImportCFDXMLTable IsNot Nothing Then
            ' Import stays enabled only if some current row has IsValid equal to 0 or 1. Null
            ' values match neither, so a table where nothing was validated keeps Import off.
            Dim dtRows As DataRow() = Me.ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            Me.ImportBarLargeButtonItem.Enabled = dtRows IsNot Nothing AndAlso dtRows.Length > 0

            Dim dtImportedRows As DataRow() = Me.ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            ' Sending responses is offered only for received invoices that have at least one row
            ' whose Imported is 0 or 1.
            Me.SendResponseBarLargeButtonItem.Enabled = Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas AndAlso dtImportedRows IsNot Nothing AndAlso dtImportedRows.Length > 0
        End If
        ' An empty grid means a fresh session that must be saved again.
        If Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            Me.SessionHasBeenSaved = False
        End If

    End Sub

    ''' <summary>
    ''' Sends whenever the table has any row. For an empty table it asks the user in interactive
    ''' mode and sends nothing in auto mode. InteractiveMode only decides whether the mail count is
    ''' reported. Errors are shown or logged and not rethrown, so callers go on with the next step.
    ''' </summary>
    Private Sub SendResponseToSuppliers(InteractiveMode As Boolean)
        Try
            Me.SetProgramMessage("Enviando respuesta a proveedores...")

            ' Select() with no filter returns every current row, so any loaded document, imported
            ' or not, allows sending.
            Dim dtRows As DataRow() = Me.ImportCFDBAL.ImportCFDXMLTable.Select()
            Dim ResponseSUP As Boolean = False
            If dtRows IsNot Nothing AndAlso dtRows.Length > 0 Then
                ResponseSUP = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        ResponseSUP = True
                    End If
                End If

            End If
            If (dtRows IsNot Nothing AndAlso dtRows.Length > 0) OrElse ResponseSUP Then
                ' The count of mails sent comes back from CLS_ImportCFD and is reported only in
                ' interactive mode.
                Dim MailsSent As Int32 = Me.ImportCFD.SendResultsToSuppliers(Me.ImportCFDBAL.ImportCFDXMLTable)
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If MailsSent > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show($"{MailsSent} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show($"SendResponseToSuppliers: {ex.Message}")
            Else
                SaveLog($"SendResponseToSuppliers: {ex.Message}")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same gating as SendResponseToSuppliers, but the mail goes through the business
    ''' layer to gInterfaseBetaConfig.EmailForResults. In auto mode, failures go to the Windows
    ''' Application event log rather than the log file.
    ''' </summary>
    Private Sub SendReportToAdministrator(InteractiveMode As Boolean)
        Try
            Me.SetProgramMessage("Enviando respuesta a Administrador...")
            Dim dtRows As DataRow() = Me.ImportCFDBAL.ImportCFDXMLTable.Select()
            Dim ResponseSUP As Boolean = False
            If dtRows IsNot Nothing AndAlso dtRows.Length > 0 Then
                ResponseSUP = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        ResponseSUP = True
                    End If
                End If
            End If

            If (dtRows IsNot Nothing AndAlso dtRows.Length > 0) OrElse ResponseSUP Then
                ' The returned count is shown only when InteractiveMode is True and not in auto
                ' mode.
                Dim MailsSent As Int32 = Me.ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If MailsSent > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show($"{MailsSent} correos fueron enviados satisfactoriamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            If Not m_AutoProcess Then
                MessageBox.Show($"SendReportToAdministrator: {ex.Message}")
            Else
                ' Writes an Error entry under the source "Minetra" in the Application log.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog($"[Valida.NET: {ex.Message}]",
                                                                           "Minetra",
                                                                            EventLogEntryType.Error,
                                                                            "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the control's corner 30 pixels up and left of the form centre: an 800 by 600 form
    ''' puts it at (370, 270). Forms 60 pixels or smaller in either dimension leave it where it is.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            Dim p As New Point(Me.Width / 2 - 30, Me.Height / 2 - 30)
            Me.XtraProgressControl1.Location = p
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the session for status Id, which is the status combo index cast to
    ''' eImportStatusCFD. It fills the direction combo, loads the general configuration once,
    ''' creates a new business object and binds its table to the grid. It then loads the input
    ''' directory and binds the progress control to the new progress table.
    ''' </summary>
    Public Sub InitData(Id As Integer)
        Try

            ' Runs before the new table is bound, so at this point it reflects the grid's previous
            ' contents.
            Me.EnableValidationButtons()

            Dim ImportDirections() As String = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            Me.ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each tipoImportDirection In ImportDirections
                Me.ImportDirectionComboBoxEdit.Properties.Items.Add(tipoImportDirection)
            Next
            ' The enum names are added in value order, so this relies on eCFDDirection values
            ' running 0, 1, 2 and so on to match the combo positions.
            Me.ImportDirectionComboBoxEdit.SelectedIndex = CInt(Me.CFDDirection)

            'Cargando Configuración general
            Me.SetProgramMessage("Se carga la configuración general...")
            ' The general configuration is loaded once and shared through gGeneralConfig. Later
            ' InitData, Validate and Import calls reuse it.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            End If

            ' The processed directory from the configuration fills the box and is passed to the
            ' new business object just below.
            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory

            'Carga de variables globales
            Me.SetProgramMessage("Cargando variables globales...")
            ' The business object is built with the direction, processed path and status, and it
            ' creates its own XML and progress tables.
            Me.ImportCFDBAL = New Interfaces.CLS_ImportCFDBAL(Me.CFDDirection, Me.ProcessedPathButtonEdit.Text, CType(Id, eImportStatusCFD))

            Me.ImportCFDBAL.ActivarFTP = Me.ActivarFTP

            ' The form keeps a reference to the business table so handlers can add and read rows
            ' directly.
            Me.dtCFDIn = Me.ImportCFDBAL.ImportCFDXMLTable
            Me.XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = Me.dtCFDIn

            ' Path overrides the configured input directory. A missing directory is skipped
            ' silently, leaving an empty table.
            If Directory.Exists(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory)) Then
                Me.ImportCFDBAL.LoadFilesFromDirectory(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory))
            End If

            Me.XtraProgressControl1.DataBindings.Clear()
            ' Bindings are cleared first because each InitData creates a new ProgressTable, and
            ' adding a second binding for the same property throws.
            Me.XtraProgressControl1.DataBindings.Add("MaxValue", Me.ImportCFDBAL.ProgressTable, "Maximum")
            Me.XtraProgressControl1.DataBindings.Add("MinValue", Me.ImportCFDBAL.ProgressTable, "Minimum")
            Me.XtraProgressControl1.DataBindings.Add("Value", Me.ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            If Me.m_AutoProcess Then
                SaveLog($"xFEC610012.InitData: {ex.Message}")
            Else
                MessageBox.Show($"xFEC610012.InitData: {ex.Message}")
            End If
        Finally
            Me.SetProgramMessage("")
            ' The Finally re-enables events and hides the progress control even after an error,
            ' which Load relies on to start auto processing.
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
            Me.XtraProgressControl1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Validates the loaded documents and writes IsValid, ResultMessage and the parsed fields back
    ''' into dtCFDIn. Import later reads those values.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then
            gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
        End If

        ' There are two paths. Without web-service validation, the business layer validates the
        ' whole table in one call. With it, each grid row is sent on its own.
        If Not gGeneralConfig.ValidateXMLforWebService Then

            Me.ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            Me.ImportCFDBAL.ValidateSATRequirements()
        Else
            ' Nothing is sent when the grid shows no rows.
            If Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then

                ' ActiveService is set once from FacturakServiceActive and reused for every row.
                Dim soapZalrevikService As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy()
                soapZalrevikService.ActiveService = soapZalrevikService.FacturakServiceActive()
                Dim dtValidated As DataTable
                ' Rows are walked by moving the grid focus, so the order and the set of rows
                ' follow the grid's current sorting and filtering.
                Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

                Me.SplashScreenManager1.ShowWaitForm()
                Try
                Dim LastVisibleRow As Boolean = False
                Dim i As Integer = 1

                While Not LastVisibleRow
                    Dim Row As DataRow = Me.XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                    ' GetFocusedDataRow gives Nothing for rows without a data row. Those rows, and
                    ' rows from another table, are skipped without a service call.
                    If Row IsNot Nothing AndAlso Row.Table IsNot Nothing AndAlso Row.Table Is Me.dtCFDIn Then
                        Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}", i, Me.XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                        Me.SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                        Dim dtFilaCFDFile As DataTable
                        ' Clone copies only the schema, so the web service receives a one-row
                        ' table with the same columns.
                        dtFilaCFDFile = Me.dtCFDIn.Clone
                        Dim drFilaCFDFile As DataRow = dtFilaCFDFile.NewRow()
                        drFilaCFDFile("num_doc") = Row("num_doc")
                        drFilaCFDFile("CreationDate") = Row("CreationDate")
                        drFilaCFDFile("CFDFileName") = Row("CFDFileName")
                        drFilaCFDFile("FileName") = Row("FileName")
                        drFilaCFDFile("CFDStruct") = Row("CFDStruct")
                        drFilaCFDFile("OriginalString") = Row("OriginalString")
                        drFilaCFDFile("Certificate") = Row("Certificate")
                        drFilaCFDFile("Folios") = Row("Folios")
                        drFilaCFDFile("DigitalSeal") = Row("DigitalSeal")
                        drFilaCFDFile("BasicContent") = Row("BasicContent")
                        drFilaCFDFile("IsValid") = Row("IsValid")
                        drFilaCFDFile("ResultMessage") = Row("ResultMessage")
                        drFilaCFDFile("Version") = Row("Version")
                        drFilaCFDFile("Imported") = Row("Imported")
                        drFilaCFDFile("InvoiceDate") = Row("InvoiceDate")
                        drFilaCFDFile("EmisorRFC") = Row("EmisorRFC")
                        drFilaCFDFile("EmisorRazonSocial") = Row("EmisorRazonSocial")
                        drFilaCFDFile("EmisorEmail") = Row("EmisorEmail")
                        drFilaCFDFile("ReceptorRFC") = Row("ReceptorRFC")
                        drFilaCFDFile("ReceptorRazonSocial") = Row("ReceptorRazonSocial")
                        drFilaCFDFile("Serie") = Row("Serie")
                        drFilaCFDFile("Folio") = Row("Folio")
                        drFilaCFDFile("UUID") = Row("UUID")
                        drFilaCFDFile("TotalAmount") = Row("TotalAmount")
                        drFilaCFDFile("Currency") = Row("Currency")
                        drFilaCFDFile("IsResultSent") = Row("IsResultSent")
                        ' Null IsActive and CFDDirection are sent as False instead of DBNull.
                        drFilaCFDFile("IsActive") = IIf(Not IsDBNull(Row("IsActive")), Row("IsActive"), False)
                        drFilaCFDFile("CFDDirection") = IIf(Not IsDBNull(Row("CFDDirection")), Row("CFDDirection"), False)
                        ' The XML text is sent after EliminaCaracteresEspeciales, while the row's
                        ' own CFDXMLString stays as it was.
                        drFilaCFDFile("CFDXMLString") = Me.ImportCFDBAL.EliminaCaracteresEspeciales(Row("CFDXMLString"))
                        drFilaCFDFile("Complemento") = Row("Complemento")
                        dtFilaCFDFile.Rows.Add(drFilaCFDFile)

                        Try
                            ' ValidarSoloEnSAT chooses the web-service method. Both methods get
                            ' the direction and status from the combo indexes cast to the enums,
                            ' plus the processed path.
                            If gGeneralConfig.ValidarSoloEnSAT Then
                                dtValidated = soapZalrevikService.ValidateSATRequirementsWebService(CType(Me.ImportDirectionComboBoxEdit.SelectedIndex, CLS_ComprobanteInfo.eCFDDirection), Me.ProcessedPathButtonEdit.Text, CType(Me.ComboBoxEditStatus.SelectedIndex, [LORVAVEX].MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD), dtFilaCFDFile)
                            Else
                                dtValidated = soapZalrevikService.ValidateSATRequirementsDetallado(CType(Me.ImportDirectionComboBoxEdit.SelectedIndex, CLS_ComprobanteInfo.eCFDDirection), Me.ProcessedPathButtonEdit.Text, CType(Me.ComboBoxEditStatus.SelectedIndex, [LORVAVEX].MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD), dtFilaCFDFile)
                            End If

                            ' The result is merged back by file name: row 0 of the returned table
                            ' is copied into every dtCFDIn row with that name.
                            Me.RefreshdtCFDIn(dtValidated, drFilaCFDFile("FileName"))

                            Dim PdfFileName As String = ""
                            ' For C:\in\F001.xml this gives C:\in\F001.pdf. When PDFs are required
                            ' and that file is missing, the row is marked invalid whatever the
                            ' service returned.
                            PdfFileName = $"{System.IO.Path.Combine(IO.Path.GetDirectoryName(drFilaCFDFile("CFDFileName")), IO.Path.GetFileNameWithoutExtension(drFilaCFDFile("CFDFileName")))}.pdf"
                            If gGeneralConfig.IsPDFRequired AndAlso Not IO.File.Exists(PdfFileName) Then
                                Row("IsValid") = False
                                Row("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                            End If

                            ' Each validated row is reset to Imported 0 and a null IsResultSent,
                            ' overwriting the values merged from the service.
                            Row("Imported") = 0
                            Row("IsResultSent") = DBNull.Value
                            'Para tratar los acuses FTP
                            If CBool(Row("IsValid") AndAlso Me.ActivarFTP) Then
                                Dim archivoXml As String = CStr(Row("CFDFileName"))
                                Dim directorio As String = System.IO.Path.Combine(IO.Path.GetDirectoryName(CStr(Row("CFDFileName"))), "FTP", CStr(Row("EmisorRFC")))
                                ' Paths are upper-cased before copying, so the copy gets an
                                ' upper-case name: C:\in\f1.xml goes to
                                ' C:\in\FTP\<EmisorRFC>\F1.XML, and the matching PDF goes to the
                                ' same folder when it exists.
                                CopyFileToDirectory(archivoXml.ToUpper, directorio)
                                If System.IO.File.Exists(PdfFileName) Then
                                    CopyFileToDirectory(PdfFileName.ToUpper, directorio)
                                End If
                            End If
                            ' DoEvents and the refresh let the grid and wait form repaint between
                            ' rows.
                            System.Windows.Forms.Application.DoEvents()
                            Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                        Catch ex As Exception
                            ' A failed service call or copy marks only this row invalid, with the
                            ' exception text. The loop continues with the next row.
                            Row("IsValid") = False
                            Row("ResultMessage") = ex.Message
                            Row("Imported") = 0
                            Row("IsResultSent") = DBNull.Value
                        End Try
                    End If

                    ' IsLastVisibleRow is read before MoveNext. On the last row, this flag is what
                    ' ends the loop.
                    LastVisibleRow = Me.XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()

                    i += 1

                End While

                'Se verifica la licencia antes de validar RFCs
                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "SIT9-3012-1K30-0001" Then
                    ' Runs only when the license serial equals the literal above. It checks every
                    ' table row, not only the rows visited in the grid.
                    Dim Compania As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

                    For Each invoice As DataRow In Me.dtCFDIn.Rows
                        ' Only rows addressed to the company RFC are checked. Names are compared
                        ' after removing commas and periods, so "Empresa, S.A." and "Empresa SA"
                        ' match. Any other difference marks the row invalid and not imported.
                        If invoice("ReceptorRFC") = Compania.Rfc Then
                            If invoice("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") = Compania.RazonSocial.Replace(",", "").Replace(".", "") Then
                                Continue For
                            Else
                                If invoice.Table.Columns.Contains("BasicContent") Then
                                    invoice("BasicContent") = False
                                End If
                                invoice("IsValid") = False
                                invoice("ResultMessage") = "La Razon Social " + invoice("ReceptorRazonSocial") + " es diferente a " + Compania.RazonSocial
                                invoice("Imported") = 0
                            End If

                        End If
                    Next
                    Me.XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                End If
                Finally
                ' Closed in Finally so the wait form does not stay up when something outside the
                ' per-row Try throws.
                Me.SplashScreenManager1.CloseWaitForm()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Imports rows one at a time by walking the grid focus. Each row goes through a load, the
    ''' import check, ImportCFD, optional accounting, optional Zalrevik sending and a series of
    ''' post-import steps. Failures inside a row mark that row through SetVerificationStatus and the
    ''' loop goes on. Only errors outside the row Try reach the caller, prefixed with "Import:".
    ''' </summary>
    Private Sub Import()
        Try
            Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            End If
            Dim SerieBAL As New [LORVAVEX].MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim IOperacionBAL As New CLS_OperacionBAL
            Dim SerieInfo As CLS_SerieInfo
            Dim IsValidForImport As Boolean = True
            Dim ServiceActive As New CLS_LicenseServiceProxy
            ' The license service proxy is used only to look up the Zalrevik project below.
            ServiceActive.LicenseServiceActive()
            Dim pInfoProject As CLS_ProjectInfo = Nothing
            ' A failed project lookup is treated the same as no project. pInfoProject stays
            ' Nothing and zalrevikSQLConnection stays empty.
            Try
                ' A project is looked up only when a project id above zero is configured.
                If gGeneralConfig.IdZalrevikProject > 0 Then
                    pInfoProject = ServiceActive.GetProject(gGeneralConfig.IdZalrevikProject)
                End If
            Catch ex As Exception
                pInfoProject = Nothing
            End Try
            Dim zalrevikSQLConnection As String = String.Empty
            Dim InforProject As CLS_ProjectInfo
            InforProject = pInfoProject
            If pInfoProject IsNot Nothing Then
                ' The Zalrevik connection string is built from the project's ebook server, user,
                ' password and database. It stays empty without a project.
                zalrevikSQLConnection = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(InforProject.EbookServer, InforProject.EbookUser, InforProject.EbookPassword, InforProject.EbookDatabase)
            End If
            InforProject = Nothing
            Dim LastVisibleRow As Boolean = False
            Counter = 1
            Dim tempView As DataView = CType(Me.XtraImportCFDGrid1.ValidateFilesGridView.DataSource, DataView)
            Total = 0
            ' With 10 rows of which 7 have IsValid True, Total is 10 when forcing and 7 otherwise.
            ' Counter advances only for rows that pass the import check, so captions run
            ' "Importando factura 1 de 7" and so on.
            If Me.Forzar Then
                Total = tempView.Table.Rows.Count
            Else
                Total = tempView.Table.Select("IsValid = True").Length
            End If

            Me.SplashScreenManager1.ShowWaitForm()

            ' Supplier data is loaded once before the loop for the business layer's per-row
            ' checks.
            Me.ImportCFDBAL.LoadSupplierInfo()

            While Not LastVisibleRow
                Dim Row As DataRow = Me.XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                ' When no data row is under focus, the loop moves on. It stops if the focus did
                ' not move, so a view that cannot advance cannot loop forever.
                If Row Is Nothing Then
                    Dim RowHandle As Integer = Me.XtraImportCFDGrid1.ValidateFilesGridView.FocusedRowHandle
                    LastVisibleRow = Me.XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    If Me.XtraImportCFDGrid1.ValidateFilesGridView.FocusedRowHandle = RowHandle Then Exit While
                    Continue While
                End If
                Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Counter, Total))
                Me.SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                Dim FileName As String = Row("CFDFileName").ToString.Trim
                Dim Version As String = Row("Version").ToString.Trim
                Dim ValidationResult As Integer = 0
                Try
                    Dim Comprobante As Object = Nothing
                    ' There are two attempts. If the first load throws, the file is rewritten from
                    ' the cleaned CFDXMLString and the load is tried once more. If both fail,
                    ' Comprobante stays Nothing and is passed as Nothing to the import check
                    ' below.
                    For i As Integer = 0 To 1
                        Try
                            Comprobante = Me.ImportCFDBAL.LoadComprobante(FileName, Version)
                            Exit For
                        Catch ex As Exception
                            If Row IsNot Nothing AndAlso Not String.IsNullOrEmpty(Row.Item("CFDXMLString").ToString) Then
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, Me.ImportCFDBAL.EliminaCaracteresEspeciales(Row.Item("CFDXMLString")))
                            End If
                        End Try
                    Next

                    ' Or, not OrElse, is used, so IsValidForImport is called even when Forzar
                    ' alone already lets the row through.
                    If Me.ImportCFDBAL.IsValidForImport(Comprobante, Row, ValidationResult, Me.Forzar, IsValidForImport, Me) Or Me.Forzar Then
                        Try
                            ' The XML is written back from CFDXMLString as UTF-8 when the file is
                            ' gone, since ImportCFD is given the path.
                            If IO.File.Exists(FileName) = False Then
                                Dim encoding As Text.Encoding = New Text.UTF8Encoding
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(FileName, encoding.GetBytes(Row("CFDXMLString").ToString))
                            End If

                            ' Every step inside this If runs only when ImportCFD reports success
                            ' for the row.
                            If Me.ImportCFDBAL.ImportCFD(FileName, Version, Row, "1", IsValidForImport, Me) Then
                                ' The series record supplies the book id and operation type that
                                ' the accounting step needs.
                                SerieInfo = SerieBAL.GetSeriesBySerie(Row("Serie").ToString.Trim)

                                'Se contabiliza el comprobante
                                Try
                                    ' Automatic receivables accounting runs only for issued
                                    ' invoices. Type Ingreso is posted as an invoice ("F") and
                                    ' type Egreso as a credit note ("N"); other types post
                                    ' nothing. Interactive mode shows the returned text.
                                    If gGeneralConfig.CxCContabilizaAutomatica AndAlso (Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas) Then
                                        Dim varib As String = ""

                                        Dim contabiliza As New [LORVAVEX].MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                        Dim operList As String = IOperacionBAL.GetOperacionByFolioNumber(SerieInfo, Row("Folio").ToString.Trim) 'Aqui se asigna información de Operation
                                        Dim idBook As Integer = SerieInfo.BookId

                                        Dim ObtenInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = contabiliza.ObtenInfoFACTURA(SerieInfo.Serie, Row("Folio").ToString.Trim)
                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Ingreso Then
                                            varib = contabiliza.ContabilizaFactura("F", ObtenInfo)
                                            If Not m_AutoProcess Then
                                                MessageBox.Show("CxC Contabilización Factura: " + varib, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If

                                        End If

                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Egreso Then
                                            varib = contabiliza.ContabilizaNotaDeCredito("N", ObtenInfo, Nothing, "")
                                            If Not m_AutoProcess Then
                                                MessageBox.Show("CxC Contabilización Nota de Crédito: " + varib, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        End If


                                    End If
                                Catch ex As Exception
                                    ' Any accounting error is replaced by a fixed message. Through
                                    ' the rethrow below, the row ends up marked failed even though
                                    ' ImportCFD already succeeded.
                                    Throw New Exception("No fue posible contabilizar factura")
                                End Try

                                ' Marks the row imported before the Zalrevik step, so a later
                                ' Zalrevik message is appended to this success text.
                                Me.ImportCFDBAL.SetVerificationStatus(Row, eImportStatusCFD.Importado, True, "Documento importado correctamente")

                                ' The Zalrevik step needs a project id above zero and automatic
                                ' sending turned on. zalrevikSQLConnection is empty when the
                                ' project lookup failed or returned nothing.
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                    Dim UUID As String = Row.Item("UUID")
                                    Dim InvoiceDate As Date = Row.Item("InvoiceDate")
                                    Dim ZalrevikInvoice As New [LORVAVEX].MINETRA.Satelites.Facturak.Business.Zalrevik.CLS_ImportationBAL(zalrevikSQLConnection)
                                    Dim msgImportationG2000 As String = String.Empty
                                    ' Start is called for each of the three directions. Only for
                                    ' received invoices is an empty result also recorded on the
                                    ' stored document.
                                    Select Case Me.m_CFDDirection

                                        Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas

                                            msgImportationG2000 = ZalrevikInvoice.Start(Row.Item("CFDFileName").ToString.Trim)

                                        Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas

                                            msgImportationG2000 = ZalrevikInvoice.Start(Row.Item("CFDFileName").ToString.Trim)

                                            ' Only received documents are marked as being in
                                            ' Zalrevik, and only when Start returned an empty
                                            ' message, which this code treats as success.
                                            If String.IsNullOrEmpty(msgImportationG2000) Then
                                                SetReceiptImportedToZalrevikByUUID(Row("UUID"))
                                            End If

                                        Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos

                                            msgImportationG2000 = ZalrevikInvoice.Start(Row.Item("CFDFileName").ToString.Trim)

                                    End Select
                                    ' The Zalrevik message is appended to the existing result:
                                    ' "Documento importado correctamente", a space, then the
                                    ' message.
                                    Row("ResultMessage") = Row("ResultMessage") & " " & msgImportationG2000

                                    'Verifica si fue cancelado durante la importaciòn
                                    If Row("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                        ' Cancellation is detected by the text *COMPROBANTE
                                        ' CANCELADO* anywhere in the combined ResultMessage,
                                        ' compared in upper case.
                                        Dim cancelFactura As New CLS_Invoices
                                        cancelFactura.CancelarFacturaImportada(UUID, InvoiceDate)

                                        ' Zalrevik cancellation and the gMaestra update happen
                                        ' only when the local cancellation took effect.
                                        If cancelFactura.GetSeCancelo = True Then
                                            ' The Zalrevik cancellation uses a label per
                                            ' direction: "Clientes" for issued, "Proveedores" for
                                            ' received and "Recibos de Nómina" for issued
                                            ' receipts.
                                            Dim eImpCancel2Zalrevik As New CLS_Interface2Zalrevik

                                            Select Case Me.m_CFDDirection
                                                Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                                    eImpCancel2Zalrevik.StartCancelacion(UUID, zalrevikSQLConnection, Me.SplashScreenManager1, "Clientes", 1)
                                                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                                    eImpCancel2Zalrevik.StartCancelacion(UUID, zalrevikSQLConnection, Me.SplashScreenManager1, "Proveedores", 1)
                                                Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                                    eImpCancel2Zalrevik.StartCancelacion(UUID, zalrevikSQLConnection, Me.SplashScreenManager1, "Recibos de Nómina", 1)
                                            End Select

                                            ' The matching gMaestra record in the Zalrevik
                                            ' database is flagged as cancelled and logged, but
                                            ' only when one with an ID above zero exists.
                                            Dim gMaestraBal As New Business.CLS_gMaestraBAL
                                            Dim gMaestra As New Entity.CLS_gMaestraInfo
                                            gMaestra = gMaestraBal.GetEntityObjectsByUUID(CStr(Row("UUID")), zalrevikSQLConnection)

                                            If gMaestra IsNot Nothing AndAlso gMaestra.ID > 0 Then
                                                gMaestra.Cancelado = True
                                                gMaestra.Informacion = "Cancelado"
                                                gMaestraBal.Save(gMaestra, Nothing, Nothing, zalrevikSQLConnection)
                                                Business.CLS_BitacoraBAL.PushBitacora("Canceladas", $"{gMaestra.Serie}{gMaestra.Folio}.xml", "", 0, "Válido", gMaestra.Origen, "")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Catch ex As Exception
                            ' Rethrowing with only the message hands the failure to the row Catch
                            ' below, which marks the row with "Importación: ...". The original
                            ' stack trace is lost.
                            Throw New Exception(ex.Message)
                        End Try

                        'procesos posteriores Pagos
                        Try
                            ' ValInterna holds a 1-based position in the list of procedures of
                            ' kind "ValInterna": "2" runs usp_ plus the second entry's name, with
                            ' @NUMDOC set. "0", "-1", an empty string or Nothing skip the step. A
                            ' null @VAL is passed on as "0".
                            If gGeneralConfig.ValInterna IsNot Nothing AndAlso gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then
                                Dim ListProcedures As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo)

                                ListProcedures = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL().GetEntityLists("ValInterna")
                                Dim collParam As New Hashtable
                                Dim collOut As New Hashtable
                                collParam.Add("@NUMDOC", Row("NUM_DOC"))
                                collOut.Add("@VAL", 0)
                                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteStoredProcedure("usp_" & ListProcedures(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, collParam, collOut, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 0)
                                Me.ImportCFDBAL.ValInterna(CType(If(IsDBNull(collOut("@VAL")), "0", collOut("@VAL")), String), Row("NUM_DOC"))
                            End If
                        Catch ex As Exception
                            'Si por alguna razón no tiene procedimiento almacenado para que posterior a la importación procese algo nuevo, no se hace nada.
                        End Try
                        ' Each post-import step has its own Try that swallows errors, so a failing
                        ' step neither stops the others nor marks the row. They run for every row
                        ' that passed the import check, whether ImportCFD returned True or False.
                        Try
                            Me.ImportCFDBAL.ValInternaNH(Row)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The list values for the issuer RFC are joined into a comma list and
                            ' stored for the document: 3 and 7 give "3,7".
                            Dim ListaRfc As Object = ImportCFDBAL.ListasRFC(Row!EmisorRFC)
                            If Not ListaRfc Is Nothing AndAlso ListaRfc.Count > 0 Then
                                Dim cadena As String = ""
                                For Each valores As Integer In ListaRfc
                                    cadena += IIf(cadena.Length = 0, "", ",") + valores.ToString
                                Next
                                Try
                                    Me.ImportCFDBAL.UpdInLista(cadena, Row!NUM_DOC)
                                Catch ex As Exception

                                End Try

                            End If

                        Catch ex As Exception

                        End Try
                        Try
                            'Si alguna factura en la importacion del datatable no pasaron validacion SAT se cancelan y se borran registros.
                            Dim _InvoicesBAL As CLS_Invoices
                            _InvoicesBAL = New CLS_Invoices

                            ' The document number and the current ResultMessage are passed to the
                            ' SAT check, which runs without showing messages.
                            _InvoicesBAL.ValidarContraElSATSinMsj(Row!NUM_DOC, Row!ResultMessage)

                        Catch ex As Exception
                        End Try
                        Try
                            Dim oCLS_ComprobanteBAL As New CLS_ComprobanteBAL
                            ' Sets the initial status of the stored document by its number.
                            oCLS_ComprobanteBAL.SetEstatusIni(Convert.ToInt32(Row!NUM_DOC))
                        Catch ex As Exception

                        End Try

                        ' Counter is the number shown in the wait-form caption for the next row.
                        Counter += 1
                    End If

                Catch ex As Exception
                    ' Any failure in the steps above marks the row as not imported, with the
                    ' message. The loop continues.
                    Me.ImportCFDBAL.SetVerificationStatus(Row, eImportStatusCFD.Importado, False, $"Importación: {ex.Message}")
                Finally
                    ' The last-row flag is read before MoveNext, as in Validate, so the loop ends
                    ' after the final visible row.
                    LastVisibleRow = Me.XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    Me.XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    System.Windows.Forms.Application.DoEvents()
                    ' The rows matching this file name are refreshed from the table behind the
                    ' grid before the next row.
                    Me.RefreshdtCFDIn(tempView.Table, FileName)
                End Try
            End While
        Catch ex As Exception
            ' The wait form is closed before rethrowing so a failure does not leave it on screen.
            If Me.SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
            Throw New Exception($"Import: {ex.Message}")
        End Try

        ' The wait form is closed here in its own Try so that a failure to close is ignored.
        Try
            Me.SplashScreenManager1.CloseWaitForm()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Flags the stored received document with this UUID as being in Zalrevik. Nothing happens when
    ''' no document is found. Errors are rethrown with the method name, which makes Import mark the
    ''' row as failed.
    ''' </summary>
    Private Sub SetReceiptImportedToZalrevikByUUID(uuid As String)
        Try
            Dim _ComprobanteBAL As New CLS_ComprobanteBAL
            Dim _ComprobanteInfo As CLS_ComprobanteInfo = _ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
            If _ComprobanteInfo IsNot Nothing Then
                _ComprobanteInfo.IsInZalrevik = True
                _ComprobanteBAL.Save(_ComprobanteInfo, "eFact_ReceivedCFD")
            End If
        Catch ex As Exception
            Throw New Exception($"SetReceiptImportedToZalrevikByUUID: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the values in row 0 of dtCFDInRows into every dtCFDIn row whose FileName equals
    ''' FileName. A Nothing table skips the refresh. The name goes into the filter unescaped, so it
    ''' relies on apostrophes having been stripped when the files were loaded.
    ''' </summary>
    Private Sub RefreshdtCFDIn(dtCFDInRows As DataTable, FileName As String)
        Dim cInRow As DataRow
        If dtCFDInRows IsNot Nothing Then
            For Each cInRow In Me.dtCFDIn.Select(String.Format("Filename = '{0}'", FileName))
                cInRow("CFDStruct") = dtCFDInRows.Rows.Item(0)("CFDStruct")
                cInRow("OriginalString") = dtCFDInRows.Rows.Item(0)("OriginalString")
                cInRow("Certificate") = dtCFDInRows.Rows.Item(0)("Certificate")
                cInRow("Folios") = dtCFDInRows.Rows.Item(0)("Folios")
                cInRow("DigitalSeal") = dtCFDInRows.Rows.Item(0)("DigitalSeal")
                cInRow("BasicContent") = dtCFDInRows.Rows.Item(0)("BasicContent")
                cInRow("IsValid") = dtCFDInRows.Rows.Item(0)("IsValid")
                cInRow("ResultMessage") = dtCFDInRows.Rows.Item(0)("ResultMessage")
                cInRow("Version") = dtCFDInRows.Rows.Item(0)("Version")
                cInRow("Imported") = dtCFDInRows.Rows.Item(0)("Imported")
                cInRow("InvoiceDate") = dtCFDInRows.Rows.Item(0)("InvoiceDate")

                cInRow("EmisorRFC") = dtCFDInRows.Rows.Item(0)("EmisorRFC")
                cInRow("EmisorRazonSocial") = dtCFDInRows.Rows.Item(0)("EmisorRazonSocial")
                cInRow("EmisorEmail") = dtCFDInRows.Rows.Item(0)("EmisorEmail")

                cInRow("ReceptorRFC") = dtCFDInRows.Rows.Item(0)("ReceptorRFC")
                cInRow("ReceptorRazonSocial") = dtCFDInRows.Rows.Item(0)("ReceptorRazonSocial")

                cInRow("Serie") = dtCFDInRows.Rows.Item(0)("Serie")
                cInRow("Folio") = dtCFDInRows.Rows.Item(0)("Folio")
                cInRow("UUID") = dtCFDInRows.Rows.Item(0)("UUID")

                cInRow("TotalAmount") = dtCFDInRows.Rows.Item(0)("TotalAmount")
                cInRow("Currency") = dtCFDInRows.Rows.Item(0)("Currency")

                cInRow("IsResultSent") = dtCFDInRows.Rows.Item(0)("IsResultSent")
                cInRow("IsActive") = dtCFDInRows.Rows.Item(0)("IsActive")

                cInRow("CFDDirection") = dtCFDInRows.Rows.Item(0)("CFDDirection")
                cInRow("IsActiveSAT") = dtCFDInRows.Rows.Item(0)("IsActiveSAT")
                ' Complemento is copied only when the source table defines that column.
                If dtCFDInRows.Columns.Contains("Complemento") Then
                    cInRow("Complemento") = dtCFDInRows.Rows.Item(0)("Complemento")
                End If
            Next
        End If

    End Sub

    Private Function MessageBoxControler(ByVal MessageString As String) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one row per XML file in InputDirectory to dtCFDIn and skips paths that are already
    ''' present. An empty or missing directory throws. Every error is rethrown with the method name
    ''' as prefix, and the wait form is closed in Finally.
    ''' </summary>
    Public Function LoadFilesFromDirectory(InputDirectory As String) As Boolean

        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                Dim InputFiles() As String = Directory.GetFiles(InputDirectory, "*.xml")

                If InputFiles IsNot Nothing AndAlso InputFiles.Length > 0 Then
                    Me.SplashScreenManager1.ShowWaitForm()
                    Dim CounterFile As Int32 = 1

                    For Each InputFile In InputFiles

                        ' The apostrophe is removed from the file name; the folder keeps its
                        ' name. RenameFile takes the bare new name, not a full path.
                        If My.Computer.FileSystem.GetName(InputFile).Contains("'") Then
                            Dim oldFilName = My.Computer.FileSystem.GetName(InputFile)
                            Dim NewFilName = oldFilName.Replace("'", "")
                            My.Computer.FileSystem.RenameFile(InputFile, NewFilName)
                            InputFile = IO.Path.Combine(IO.Path.GetDirectoryName(InputFile), NewFilName)
                        End If

                        Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", CounterFile, InputFiles.Length))
                        Me.SplashScreenManager1.SetWaitFormDescription(InputFile & "...")

                        ' Apostrophes are doubled inside the filter literal, so a'b.xml is
                        ' searched as 'a''b.xml'. A path already in the table is skipped, so
                        ' reloading a directory adds only new files.
                        Dim FilterQuery As String = String.Format("{0}='{1}'", "CfdFileName", InputFile.Replace("'", "''"))

                        Dim dtRows() As DataRow = Me.dtCFDIn.Select(FilterQuery)
                        If dtRows IsNot Nothing AndAlso dtRows.Length = 0 Then
                            Dim fi As New FileInfo(InputFile)
                            If fi.Exists Then
                                Dim drNew As DataRow = Me.dtCFDIn.NewRow
                                drNew("CfdFileName") = InputFile
                                If Me.dtCFDIn.Columns.Contains("FileName") Then
                                    drNew("FileName") = fi.Name
                                End If
                                ' The XML text is read from the full path of the file and kept in
                                ' the row.
                                drNew("CFDXMLString") = Interfaces.CLS_ImportCFDBAL.ReadTextFile(fi.FullName, Nothing)

                                Me.dtCFDIn.Rows.Add(drNew)
                            End If
                        End If

                        CounterFile += 1
                    Next

                End If
            Else
                ' The Catch below wraps this message like any other error.
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim msg As String = $"CLS_ImportCFDBAL.LoadFilesFromDirectory: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            ' Closed only if shown, because the wait form is opened only when the directory holds
            ' XML files.
            If SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies FileName into TargetDirectory, creating the directory when needed and replacing an
    ''' existing file of the same name. Nothing happens when the target is empty or the source is
    ''' missing. Errors are rethrown with a prefix.
    ''' </summary>
    Public Sub CopyFileToDirectory(FileName As String, TargetDirectory As String)

        Try
            If (Not String.IsNullOrEmpty(TargetDirectory)) And (System.IO.File.Exists(FileName)) Then
                Dim SourceFileInfo As New FileInfo(FileName)
                If Not Directory.Exists(TargetDirectory) Then
                    Directory.CreateDirectory(TargetDirectory)
                End If
                Dim TargetFile As String = IO.Path.Combine(TargetDirectory, SourceFileInfo.Name)
                ' Copying a file onto itself is skipped. The comparison ignores case, so an
                ' upper-cased path and the original count as the same file.
                If String.Compare(FileName, TargetFile, True) <> 0 Then
                    ' An existing target is deleted first, since File.Copy without overwrite
                    ' throws when the target exists.
                    If System.IO.File.Exists(TargetFile) Then
                        System.IO.File.Delete(TargetFile)
                    End If
                    System.IO.File.Copy(FileName, TargetFile)
                End If
            End If
        Catch ex As Exception
            Dim msg As String = $"CLS_ImportCFDBAL.CopyFileToDirectory: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Metodo para el envio de acuses a proveedores sin Interfase Beta activa
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EviaAcuseAProveedores()
        ' Sends acknowledgements to suppliers without the reception interface configuration. Every
        ' error is swallowed.
        Try

            Me.SetProgramMessage("Enviando acuse a proveedores...")
            ' Only rows with Imported 0 or 1 count. With none, interactive mode asks the user and
            ' auto mode sends nothing.
            Dim dtRows As DataRow() = Me.ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim ResponseSUP As Boolean = False
            If dtRows IsNot Nothing AndAlso dtRows.Length > 0 Then
                ResponseSUP = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        ResponseSUP = True
                    End If
                End If

            End If
            If (dtRows IsNot Nothing AndAlso dtRows.Length > 0) OrElse ResponseSUP Then
                ' A new CLS_ImportCFD is created here, separate from the form's ImportCFD field.
                Dim ImCFD As New CLS_ImportCFD
                ImCFD.EnviaAcuseAProveedores(Me.ImportCFDBAL.ImportCFDXMLTable)

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to ValidaNetLog.txt, a relative path resolved against the process's current
    ''' directory. Any write error is ignored, so logging cannot interrupt processing.
    ''' </summary>
    Private Sub SaveLog(msg As String)
        Try
            System.IO.File.AppendAllLines("ValidaNetLog.txt", New String() {msg})
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
