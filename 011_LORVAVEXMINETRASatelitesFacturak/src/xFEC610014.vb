' A WinForms form that loads CFD XML files into a DataTable, validates them, imports them row by
' row, then saves the session and emails the results. Validation runs either through
' CLS_ImportCFDBAL or one row at a time through a web service proxy. InitData builds a fresh
' CLS_ImportCFDBAL and binds its ImportCFDXMLTable, held here as dtCFDIn, to the grid; the file
' pickers, Validate, Import and RefreshdtCFDIn all read and write that same table. Each button
' handler uses the shared bEnableEvents flag as a re-entry guard: it clears the flag on entry and
' restores it in Finally. With AutoProcess set, errors go to SaveLog instead of message boxes, and
' Load can drive a whole run by clicking Start.
Imports CHK_NETWinForms
Imports DevExpress.Data
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports System.IO
Imports System.Text

Public Class xFEC610014
    Implements IShowOrHideSplashScreenManager

#Region " Variables "
    ''' <summary>
    ''' Check-mark selection over the grid view, built on Load; the delete button hands it to
    ''' ImportCFD.DeleteInvalidSelection and clears it afterwards.
    ''' </summary>
    Private TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Replaced by a new instance on every InitData call (Load and each Filter click), so anything
    ''' it holds, including ActivarFTP, lasts only until the next filter.
    ''' </summary>
    Private ImportCFDBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once on Load and kept for the form's life; used to delete invalid rows and to mail
    ''' results to suppliers, separately from the BAL above.
    ''' </summary>
    Private ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' The same object as ImportCFDBAL.ImportCFDXMLTable and the grid's data source, so rows added
    ''' here appear in the grid and are the rows Validate and Import walk.
    ''' </summary>
    Private dtCFDIn As DataTable
    ''' <summary>
    ''' Set only after a successful save; FormClosing skips its prompt while it is True, and
    ''' EnableValidationButtons sets it back to False once the grid is empty.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Copied into each new BAL by InitData and read by Validate to decide on FTP copies; set it
    ''' before Load so the first BAL gets it.
    ''' </summary>
    Public ActivarFTP As Boolean = False
    ''' <summary>
    ''' True only during the ValFor and Forzar runs and reset in their Finally blocks; Import reads
    ''' it to count every row in Total and to import rows that failed validation.
    ''' </summary>
    Private Forzar As Boolean = False
    ''' <summary>
    ''' Counter and Total are fields rather than locals of Import because
    ''' ChangeShowOrHideSplashScreenManagerForImportProcess rebuilds the "n of m" caption from them
    ''' when the business layer reopens the wait form.
    ''' </summary>
    Private Counter As Integer = 1
    Private Total As Integer = 0
    Private isForCFDExt2FE As Boolean = False
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    ''' <summary>
    ''' Read by InitData to choose the direction combo item and to build the BAL, so it has to be
    ''' set before Load; it also limits supplier replies to Egreso and picks the Zalrevik category
    ''' in Import.
    ''' </summary>
    Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            Return m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

    Private m_CFDImportStatus As eImportStatusCFD
    Public Property CFDImportStatus() As eImportStatusCFD
        Get
            Return m_CFDImportStatus
        End Get
        Set(ByVal value As eImportStatusCFD)
            m_CFDImportStatus = value
        End Set
    End Property

    Private m_AutoProcess As Boolean = False
    ''' <summary>
    ''' When True, message boxes are suppressed and errors go to SaveLog. FormClosing also saves
    ''' without asking, and Load can start processing by itself if the interface configuration
    ''' allows it.
    ''' </summary>
    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(ByVal value As Boolean)
            m_AutoProcess = value
        End Set
    End Property

    Private m_Path As String = ""
    ''' <summary>
    ''' Input folder scanned by InitData; when left empty, gGeneralConfig.ImportInputDirectory is
    ''' used instead.
    ''' </summary>
    Public Property Path() As String
        Get
            Return m_Path
        End Get
        Set(ByVal value As String)
            m_Path = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Called back by the business layer, which receives Me from Import, to hide the wait form (for
    ''' instance around a dialog) and show it again. Showing is skipped when it is already visible.
    ''' The caption is rebuilt from Counter and Total so it matches Import's progress.
    ''' </summary>
    Public Sub ChangeShowOrHideSplashScreenManagerForImportProcess(Show As Boolean) Implements IShowOrHideSplashScreenManager.ChangeShowOrHideSplashScreenManagerForImportProcess
        If (Show) Then
            If (Not SplashScreenManager1.IsSplashFormVisible) Then
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Counter, Total))
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
            End If
        Else
            If (SplashScreenManager1.IsSplashFormVisible) Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only on an unsaved session whose grid has rows. If the DataTable has pending changes,
    ''' an interactive user either cancels the close (No) or saves first (Yes). In AutoProcess, or
    ''' when there are no changes, the save button is clicked without asking. That click runs the
    ''' save handler only if bEnableEvents is True at that moment.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not SessionHasBeenSaved Then
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                ' GetChanges returns Nothing when nothing was added, edited or deleted since the
                ' last AcceptChanges, which is why Nothing is checked before Rows.Count.
                Dim chages As DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges
                If (chages IsNot Nothing) AndAlso (chages.Rows.Count > 0) Then
                    If Not m_AutoProcess Then
                        If MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                        Else
                            SaveAndFinishBarLargeButtonItem.PerformClick()
                        End If
                    Else
                        SaveAndFinishBarLargeButtonItem.PerformClick()
                    End If
                Else
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' bStart lets this body run once per form lifetime. The status combo gets the eImportStatusCFD
    ''' names in GetNames order and index 0 is selected, so the first InitData loads with that
    ''' status. The check-mark selection is built after InitData has bound the grid.
    ''' </summary>
    Private Sub xFEC610014_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Try
                    ImportCFD = New CLS_ImportCFD
                    ' Global read later by StartProcess (CloseWhenFinish) and by
                    ' SendReportToAdministrator (EmailForResults).
                    gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL).LoadConfiguration

                    Dim CFDImportStatusNames() As String = System.Enum.GetNames(GetType(eImportStatusCFD))
                    For Each status As String In CFDImportStatusNames
                        Me.ComboBoxEditStatus.Properties.Items.Add(status)
                    Next
                    Me.ComboBoxEditStatus.SelectedIndex = 0

                    InitData(ComboBoxEditStatus.SelectedIndex)
                    TempGridCheckMarksSelection = New Common.GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)
                    ' In AutoProcess, a missing interface configuration is logged and the form
                    ' closes. If the configuration exists but AutoStart is off, the form just
                    ' stays open.
                    If m_AutoProcess Then
                        If gInterfaseBetaConfig IsNot Nothing Then
                            If gInterfaseBetaConfig.AutoStart Then
                                StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            SaveLog("No se ha configurado [Interfaz Recepcion].")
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
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each chosen XML file as a new dtCFDIn row holding its full path, its bare name (when
    ''' that column exists) and its text. Unlike LoadFilesFromDirectory, nothing checks for a path
    ''' already in the table, so picking the same file twice adds two rows.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                Dim fileNames() As String = Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML",
                                                                                                "Comprobantes Fiscales Digitales (*.xml)|*.xml",
                                                                                                "xml",
                                                                                                True)
                For Each filename In fileNames
                    ' Paths over 250 characters are cut to the first 150 characters (more when the
                    ' folder is longer, so the folder stays whole) plus the last
                    ' 4, which keeps ".xml". For example, a 260-character path becomes 154
                    ' characters. If a file with the shorter name already exists, the file is left
                    ' where it is and loaded under its long name.
                    If filename.Length > 250 Then
                        Dim FileNamewthouExtension = filename.Substring(0, Math.Max(150, System.IO.Path.GetDirectoryName(filename).Length + 2))
                        Dim fileExtension = filename.Substring(filename.Length - 4, 4)
                        Dim filename2 = FileNamewthouExtension + fileExtension
                        Dim newFile = New FileInfo(filename2)
                        If Not newFile.Exists Then
                            File.Move(filename, filename2)
                            filename = filename2
                        End If
                    End If
                    ' Apostrophes are removed by renaming the file on disk, because later
                    ' DataTable.Select filters wrap names in single quotes; for example fac'01.xml
                    ' becomes fac01.xml.
                    If filename.Contains("'") Then
                        Dim file = My.Computer.FileSystem.GetName(filename)
                        My.Computer.FileSystem.RenameFile(filename, file.Replace("'", ""))
                        filename = filename.Replace("'", "")
                    End If
                    If (Not String.IsNullOrEmpty(filename)) Then
                        Dim f As New FileInfo(filename)
                        ' A file that has disappeared since the dialog closed is skipped rather
                        ' than added.
                        If f.Exists Then
                            Dim r As DataRow = dtCFDIn.NewRow
                            r("CFDFileName") = filename
                            If dtCFDIn.Columns.Contains("FileName") Then
                                r("FileName") = f.Name
                            End If
                            ' The file text is captured now and kept in CFDXMLString; Validate
                            ' sends a cleaned copy of it, and Import uses it to rewrite or
                            ' recreate the XML file on disk.
                            r("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(filename, Nothing)

                            dtCFDIn.Rows.Add(r)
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

        End If
    End Sub

    ''' <summary>
    ''' Adds only the top-level *.xml files of the chosen folder, through LoadFilesFromDirectory; an
    ''' empty path leaves the table unchanged.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                Dim strDirectory As String = Common.Classes.CLS_Directory.SelectPath()
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If (Not String.IsNullOrEmpty(strDirectory)) Then
                    LoadFilesFromDirectory(strDirectory)
                End If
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
        End If
    End Sub

    ''' <summary>
    ''' Entry point for unattended runs; Load clicks it when AutoStart is on. It processes only when
    ''' the BAL table already holds rows, but CloseWhenFinish closes the form either way.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The automatic run uses ImportCFDBAL.ImportCFDs rather than this form's Import,
                ' so the per-row posting, Zalrevik and list steps do not run here.
                ' SendResponseToSuppliers and SendReportToAdministrator get False, so the count
                ' messages are not shown.
                If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()
                    SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs()
                    SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers(False)
                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator(False)
                    ' The save handler ignores clicks while bEnableEvents is False, so the flag is
                    ' raised just for the click and lowered again, leaving this handler's Finally
                    ' to restore it as usual.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False
                End If
                If gInterfaseBetaConfig IsNot Nothing Then
                    If gInterfaseBetaConfig.CloseWhenFinish Then
                        Close()
                    End If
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
        End If
    End Sub

    ''' <summary>
    ''' Validates and then imports every row in one click. Supplier and administrator mails are sent
    ''' here only when the configured license serial equals one fixed value; otherwise they go out
    ''' from SendResponseBarLargeButtonItem.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If (dtCFDIn IsNot Nothing) AndAlso (dtCFDIn.Rows.Count > 0) Then
                    ' The progress control is centered on the current form size before it is
                    ' shown; Finally hides it again even after a failure.
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()
                    SetProgramMessage("Intentando la importación de facturas...")
                    Import()

                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "HDT1-1120-1QY1-0000" Then
                        SetProgramMessage("Enviando resultados a los proveedores...")
                        SendResponseToSuppliers(False)
                        SetProgramMessage("Enviando resultados al Administrador...")
                        SendReportToAdministrator(False)
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If
            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbNewLine, ex.StackTrace))
                Else
                    MessageBox.Show(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbNewLine, ex.StackTrace))
                End If
            Finally
                XtraProgressControl1.Visible = False
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Like ValidateBarLargeButtonItem, but with Forzar set: Import counts every row for its
    ''' caption, imports rows whatever their validation result, and the session is saved straight
    ''' away. Forzar is cleared in Finally so a failure cannot leave later runs forced.
    ''' </summary>
    Private Sub ValForBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValForBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If (dtCFDIn IsNot Nothing) AndAlso (dtCFDIn.Rows.Count > 0) Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True
                    Forzar = True
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    Validate()
                    SetProgramMessage("Intentando la importación de facturas...")
                    Import()
                    ' Raised around the click for the same reason as in StartProcess: the save
                    ' handler only runs while bEnableEvents is True.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If
            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog(String.Format("ValForBarLargeButtonItem_ItemClick: {0}", ex.Message))
                Else
                    MessageBox.Show(String.Format("ValForBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbNewLine, ex.StackTrace))
                End If
            Finally
                Forzar = False
                XtraProgressControl1.Visible = False
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Imports without validating first. Import takes its Total from the IsValid values already in
    ''' the table, and the BAL's IsValidForImport decides row by row.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If (dtCFDIn IsNot Nothing) AndAlso (dtCFDIn.Rows.Count > 0) Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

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
                If m_AutoProcess Then
                    SaveLog(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
                Else
                    MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
                End If
            Finally
                ' Import can fail after showing the wait form, so it is closed here when still
                ' visible.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs a forced import only if at least one row of the underlying table has IsValid = False;
    ''' rows whose IsValid is null do not count. The forced Import then walks every visible grid
    ''' row, valid rows included.
    ''' </summary>
    Private Sub ForzarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ForzarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If (dtCFDIn IsNot Nothing) AndAlso (dtCFDIn.Rows.Count > 0) Then

                    ' The grid's DataSource is used as a DataView; its Table holds all rows,
                    ' including any the grid filters out.
                    Dim dv As DataView = XtraImportCFDGrid1.ValidateFilesGridView.DataSource
                    Dim rFalsas = dv.Table.Select("IsValid = False")
                    Dim invalidCount = rFalsas.Length
                    If invalidCount > 0 Then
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
                        MessageBox.Show("No hay archivos con error a importar.")
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If
                End If
            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
                Else
                    MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
                End If
            Finally
                Forzar = False
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads supplier data and calls the BAL's Update before mailing. Supplier mail runs in
    ''' interactive mode so the sent count is shown; the administrator report does not show its
    ''' count.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ImportCFDBAL.LoadSupplierInfo()
                ImportCFDBAL.Update()
                SendResponseToSuppliers(True)
                SendReportToAdministrator(False)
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
        End If
    End Sub


    ''' <summary>
    ''' Writes start and end markers to the bitácora around SaveAndFinishSesion. If the save throws,
    ''' the end marker is skipped and SessionHasBeenSaved stays False, so closing will prompt again.
    ''' FormClosing, StartProcess and ValFor reach this code through PerformClick.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim BL As New CLS_Bitacora()
            Try
                SetProgramMessage("Guardando y terminando esta sesion...")
                BL.PushBitacora(99, CLS_BitacoraInfo.eType.Estado, "INICIA: SaveAndFinishSesion")
                ImportCFDBAL.SaveAndFinishSesion()
                BL.PushBitacora(99, CLS_BitacoraInfo.eType.Estado, "TERMINA: SaveAndFinishSesion")
                SessionHasBeenSaved = True
                If Not m_AutoProcess Then
                    MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                If m_AutoProcess Then
                    SaveLog(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
                Else
                    MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbNewLine, ex.StackTrace))
                End If
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes only while the status combo shows the Invalido status and rows are loaded. The
    ''' check-marked rows go to ImportCFD.DeleteInvalidSelection, which returns how many it deleted;
    ''' zero leads to the hint to save the session first. The check marks are cleared in Finally
    ''' whatever happened.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")
                If (dtCFDIn IsNot Nothing) AndAlso (dtCFDIn.Rows.Count > 0) Then
                    ' EditValue is compared with the enum member's name as text, so this depends
                    ' on the combo holding names, as Load fills it.
                    If (ComboBoxEditStatus.EditValue = eImportStatusCFD.Invalido.ToString) Then
                        Dim CountDeletedRecords As Integer = 0
                        CountDeletedRecords = ImportCFD.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1)
                        If CountDeletedRecords > 0 Then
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
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Windows.Forms.Application.DoEvents()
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

    Private Sub ReportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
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

    ''' <summary>
    ''' The chosen folder only updates the text box; the BAL reads it at the next InitData, and
    ''' web-service validation passes the text directly.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ProcessedPathButtonEdit.Text = Common.Classes.CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps button states in step with the rows bound to the grid.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(sender As Object, e As EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        EnableValidationButtons()
    End Sub

    Private Sub xFEC610014_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Reloads the session with the selected status index, which InitData casts to
    ''' eImportStatusCFD. Deleting stays disabled on the first status, and the delete handler also
    ''' requires the Invalido status.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(sender As Object, e As EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(Me.ComboBoxEditStatus.SelectedIndex)
        If (Me.ComboBoxEditStatus.SelectedIndex = 0) Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub


    Private Sub PrintValidationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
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

#Region " Functions "

    ''' <summary>
    ''' Every button first needs at least one data row in the grid. When the BAL table exists,
    ''' Import also needs a row whose IsValid is 0 or 1, and supplier replies need the Egreso
    ''' direction plus a row whose Imported is set. For example, a table whose rows all have a null
    ''' IsValid leaves Import disabled while Validate stays enabled.
    ''' </summary>
    Private Sub EnableValidationButtons()
        ValidateBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ImportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SendResponseBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ReportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SaveAndFinishBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ValForBarButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        If ImportCFDBAL IsNot Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable IsNot Nothing Then

            Dim ValidadoFilterResult As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "",
                                                                                 DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = ValidadoFilterResult IsNot Nothing AndAlso ValidadoFilterResult.Length > 0

            Dim ImportedFilterResult As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "",
                                                                                          DataViewRowState.CurrentRows)
            SendResponseBarLargeButtonItem.Enabled = CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Egreso AndAlso ImportedFilterResult IsNot Nothing AndAlso ImportedFilterResult.Length > 0


        End If
        ' An empty grid marks the session as unsaved again, so the next set of loaded rows is
        ' guarded by FormClosing afresh.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            SessionHasBeenSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Select() with no filter returns every row, so any row at all counts as something to send.
    ''' Only an empty table triggers the question, and in AutoProcess an empty table sends nothing.
    ''' The sent count is reported only in interactive mode outside AutoProcess. Errors are shown or
    ''' logged and never rethrown, so callers go on to their next step.
    ''' </summary>
    Private Sub SendResponseToSuppliers(InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            Dim ImportedFilterResult As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select()
            Dim Sendanyway As Boolean = False
            If (ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0) Then
                Sendanyway = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Sendanyway = True
                    End If
                End If
            End If
            If ((ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0)) OrElse (Sendanyway) Then
                Dim CountSent As Integer = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CountSent > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", CountSent), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                MessageBox.Show(String.Format("SendResponseToSuppliers: {0}", ex.Message))
            Else
                SaveLog(String.Format("SendResponseToSuppliers: {0}", ex.Message))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same gating as SendResponseToSuppliers, but the BAL mails the session results to
    ''' gInterfaseBetaConfig.EmailForResults. In AutoProcess, failures go to the Windows Application
    ''' event log rather than SaveLog.
    ''' </summary>
    Private Sub SendReportToAdministrator(InteractiveMode As Boolean)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            Dim ImportedFilterResult As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select()
            Dim Sendanyway As Boolean = False
            If (ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0) Then
                Sendanyway = True
            Else
                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Sendanyway = True
                    End If
                End If
            End If
            If ((ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0)) OrElse (Sendanyway) Then
                Dim CountSent As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If CountSent > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", CountSent), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
            Else
                CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the control 30 pixels up and left of the form's center: an 800x600 form puts it at
    ''' (370, 270). The halves are Doubles converted to Integer with VB rounding, so a width of 801
    ''' gives 370.5, which rounds to even 370. Forms 60 pixels or smaller on either side leave the
    ''' control where it is.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If ((Me.Width > 60) AndAlso (Me.Height > 60)) Then
            Dim NewLocation As New Point((Me.Width / 2) - 30, (Me.Height / 2) - 30)
            XtraProgressControl1.Location = NewLocation
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the session for the given status index. It fills the direction combo, loads
    ''' gGeneralConfig once and creates a new BAL whose table replaces dtCFDIn and the grid source.
    ''' It then scans the input folder and rebinds the progress control to the new BAL's
    ''' ProgressTable. Errors are shown or logged, not rethrown.
    ''' </summary>
    Public Sub InitData(Id As Integer)
        Try
            EnableValidationButtons()
            Dim CFDImportDirectionNames() As String = System.Enum.GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ' Cleared first because InitData runs again on every Filter click and would otherwise
            ' add the names twice.
            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each ImportDirectionName As String In CFDImportDirectionNames
                Me.ImportDirectionComboBoxEdit.Properties.Items.Add(ImportDirectionName)
            Next
            ' The enum's numeric value is used directly as the position among the names added
            ' above.
            Me.ImportDirectionComboBoxEdit.SelectedIndex = CFDDirection

            SetProgramMessage("Se carga la configuración general...")
            ' Loaded only if nothing has loaded it yet; Validate and Import make the same check,
            ' so whichever runs first fills the shared global.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion
            End If
            Me.ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory

            SetProgramMessage("Cargando variables globales...")
            ' The status index is cast to eImportStatusCFD, so combo positions have to line up
            ' with the enum values for the intended status to load.
            ImportCFDBAL = New CLS_ImportCFDBAL(CFDDirection, Me.ProcessedPathButtonEdit.Text, CType(Id, eImportStatusCFD))
            ImportCFDBAL.ActivarFTP = ActivarFTP
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn

            ' Path, when set, takes precedence over the configured input directory; a folder that
            ' doesn't exist is skipped without an error.
            If (IO.Directory.Exists(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory))) Then
                ImportCFDBAL.LoadFilesFromDirectory(IIf(Path <> "", Path, gGeneralConfig.ImportInputDirectory))
            End If

            ' The old bindings are removed first because each call binds to the ProgressTable of a
            ' brand-new BAL, and binding a property that is already bound throws.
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
            bEnableEvents = True
            Me.Cursor = Cursors.Default
            XtraProgressControl1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' With ValidateXMLforWebService off, the BAL validates its whole table in one call. Otherwise
    ''' each visible grid row goes alone to the web service and is merged back. The row is then
    ''' checked for a matching PDF and, optionally, copied to the FTP folder; a failure marks only
    ''' that row invalid. Afterwards, under one fixed license serial, receiver names are compared
    ''' with the company record.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then
            gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion
        End If

        If Not gGeneralConfig.ValidateXMLforWebService Then
            ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
        Else
            ' Rows are reached by moving grid focus from the first visible row, so the grid's
            ' filter and sort decide which rows are validated and in what order.
            If (XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0) Then
                Dim CFDWebServiceProxy As New CLS_FacturakServiceProxy
                CFDWebServiceProxy.ActiveService = CFDWebServiceProxy.FacturakServiceActive()
                XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
                SplashScreenManager1.ShowWaitForm()
                Try
                ' isLastVisibleRow is read before MoveNext, so the row that was last still gets
                ' processed once before the loop ends.
                Dim isLastVisibleRow As Boolean = False
                Dim rc As Integer = 1
                Do While Not isLastVisibleRow
                    Dim drSource As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow()
                    ' Handles that give no DataRow, or a row from another table, are skipped, but
                    ' rc still advances, so the caption counts grid rows.
                    If drSource IsNot Nothing AndAlso
                        drSource.Table IsNot Nothing AndAlso
                        drSource.Table Is dtCFDIn Then


                        SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}",
                                                                              rc, XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                        SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                        ' A one-row clone keeps dtCFDIn's schema for the web service without
                        ' sending the other rows. IsActive and CFDDirection become False when
                        ' null, and the XML text is cleaned with EliminaCaracteresEspeciales
                        ' first.
                        Dim dtCFDTmp As DataTable = dtCFDIn.Clone
                        Dim rCFDTmp As DataRow = dtCFDTmp.NewRow
                        rCFDTmp("num_doc") = drSource("num_doc")
                        rCFDTmp("CreationDate") = drSource("CreationDate")
                        rCFDTmp("CFDFileName") = drSource("CFDFileName")
                        rCFDTmp("FileName") = drSource("FileName")
                        rCFDTmp("CFDStruct") = drSource("CFDStruct")
                        rCFDTmp("OriginalString") = drSource("OriginalString")
                        rCFDTmp("Certificate") = drSource("Certificate")
                        rCFDTmp("Folios") = drSource("Folios")
                        rCFDTmp("DigitalSeal") = drSource("DigitalSeal")
                        rCFDTmp("BasicContent") = drSource("BasicContent")
                        rCFDTmp("IsValid") = drSource("IsValid")
                        rCFDTmp("ResultMessage") = drSource("ResultMessage")
                        rCFDTmp("Version") = drSource("Version")
                        rCFDTmp("Imported") = drSource("Imported")
                        rCFDTmp("InvoiceDate") = drSource("InvoiceDate")
                        rCFDTmp("EmisorRFC") = drSource("EmisorRFC")
                        rCFDTmp("EmisorRazonSocial") = drSource("EmisorRazonSocial")
                        rCFDTmp("EmisorEmail") = drSource("EmisorEmail")
                        rCFDTmp("ReceptorRFC") = drSource("ReceptorRFC")
                        rCFDTmp("ReceptorRazonSocial") = drSource("ReceptorRazonSocial")
                        rCFDTmp("Serie") = drSource("Serie")
                        rCFDTmp("Folio") = drSource("Folio")
                        rCFDTmp("UUID") = drSource("UUID")
                        rCFDTmp("TotalAmount") = drSource("TotalAmount")
                        rCFDTmp("Currency") = drSource("Currency")
                        rCFDTmp("IsResultSent") = drSource("IsResultSent")
                        rCFDTmp("IsActive") = IIf(Not IsDBNull(drSource("IsActive")), drSource("IsActive"), False)
                        rCFDTmp("CFDDirection") = IIf(Not IsDBNull(drSource("CFDDirection")), drSource("CFDDirection"), False)
                        rCFDTmp("CFDXMLString") = ImportCFDBAL.EliminaCaracteresEspeciales(drSource("CFDXMLString"))
                        rCFDTmp("Complemento") = drSource("Complemento")

                        dtCFDTmp.Rows.Add(rCFDTmp)

                        Try
                            'Llamar Web Service y procesar dtCFDTmp
                            Dim dtCFDOutTmp As DataTable

                            If gGeneralConfig.ValidarSoloEnSAT Then
                                ' ValidarSoloEnSAT chooses between the plain SAT check and the
                                ' detailed one. Both take the direction, processed folder and
                                ' status from the form's controls rather than from the properties.
                                dtCFDOutTmp = CFDWebServiceProxy.ValidateSATRequirementsWebService(
                                    ImportDirectionComboBoxEdit.SelectedIndex,
                                    ProcessedPathButtonEdit.Text,
                                    ComboBoxEditStatus.SelectedIndex,
                                    dtCFDTmp)
                            Else
                                dtCFDOutTmp = CFDWebServiceProxy.ValidateSATRequirementsDetallado(
                                ImportDirectionComboBoxEdit.SelectedIndex,
                                ProcessedPathButtonEdit.Text,
                                ComboBoxEditStatus.SelectedIndex,
                                dtCFDTmp)
                            End If


                            'Refrescar valores de dtCFDIn
                            RefreshdtCFDIn(dtCFDOutTmp, rCFDTmp("FileName"))

                            Dim RutaPDF As String = ""
                            ' The PDF is expected beside the XML under the same base name:
                            ' C:\in\A1.xml gives C:\in\A1.pdf. With IsPDFRequired on and that file
                            ' missing, the row fails even if the service accepted it.
                            RutaPDF = String.Format("{0}.pdf", System.IO.Path.Combine(System.IO.Path.GetDirectoryName(rCFDTmp("CFDFileName")), System.IO.Path.GetFileNameWithoutExtension(rCFDTmp("CFDFileName"))))

                            If gGeneralConfig.IsPDFRequired Then
                                If Not System.IO.File.Exists(RutaPDF) Then
                                    drSource("IsValid") = False
                                    drSource("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                                End If
                            End If

                            ' Imported goes back to 0 and IsResultSent to null after each
                            ' validation, so a revalidated row has to be imported and reported
                            ' again.
                            drSource("Imported") = 0

                            drSource("IsResultSent") = DBNull.Value

                            ' Valid rows are copied, together with their PDF when present, to <XML
                            ' folder>\FTP\<EmisorRFC>, for example C:\in\FTP\ABC123. Because the
                            ' RFC comes from invoice data, the path is first checked to stay under
                            ' the FTP folder; a value such as ..\x resolves outside it and fails
                            ' the row through the Catch below.
                            If (CBool(drSource("IsValid"))) AndAlso (ActivarFTP) Then
                                'Acciones de FTP
                                Dim strXMLFile As String = drSource("CFDFileName")
                                Dim strFTPDirectory As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(drSource("CFDFileName")), "FTP")
                                Dim strResultXMLFile As String = System.IO.Path.Combine(strFTPDirectory, drSource("EmisorRFC"))
                                If Not IsPathInsideDirectory(strResultXMLFile, strFTPDirectory) Then
                                    Throw New Exception(String.Format("El RFC del emisor no es válido como directorio FTP: {0}", drSource("EmisorRFC")))
                                End If
                                CopyFileToDirectory(strXMLFile.ToUpper, strResultXMLFile)
                                If System.IO.File.Exists(RutaPDF) Then
                                    CopyFileToDirectory(RutaPDF.ToUpper, strResultXMLFile)
                                End If
                            End If

                            Application.DoEvents()
                            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                        Catch ex As Exception
                            ' Any failure for this row, from the service call to the FTP copy,
                            ' marks only this row invalid with the error text, and the loop moves
                            ' on.
                            drSource("IsValid") = False
                            drSource("ResultMessage") = ex.Message
                            drSource("Imported") = 0
                            drSource("IsResultSent") = DBNull.Value
                        End Try
                    End If
                    isLastVisibleRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    rc += 1
                Loop

                ' Applies only under one fixed license serial. Rows whose receiver RFC equals the
                ' company RFC, but whose receiver name differs once commas and periods are
                ' dropped, are failed and un-imported. For example, "EMPRESA, S.A." and "EMPRESA
                ' SA" both reduce to "EMPRESA SA" and pass.
                If PROCNASA.GLOBAL.CONFIG.LicenseSerial = "SIT9-3012-1K30-0001" Then
                    'valida el nombre de la compañia 
                    Dim CBL = New CLS_CompaniaBAL
                    Dim CompaniaInfoObj As CLS_CompaniaInfo = CBL.GetCompaniaInfo()

                    For Each drow As DataRow In dtCFDIn.Rows
                        If (drow("ReceptorRFC") = CompaniaInfoObj.Rfc) AndAlso (Not drow("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") = CompaniaInfoObj.RazonSocial.Replace(",", "").Replace(".", "")) Then
                            If drow.Table.Columns.Contains("BasicContent") Then
                                drow("BasicContent") = False
                            End If
                            drow("IsValid") = False
                            drow("ResultMessage") = "La Razon Social " + drow("ReceptorRazonSocial") + " es diferente a " + CompaniaInfoObj.RazonSocial
                            drow("Imported") = 0
                        End If
                    Next

                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                End If

                Finally
                ' The wait form is closed even when something outside the per-row Try throws.
                SplashScreenManager1.CloseWaitForm()
                End Try

            End If
        End If


    End Sub

    ''' <summary>
    ''' Walks every visible grid row from the first and imports each one IsValidForImport accepts,
    ''' or every row when Forzar is set, then runs follow-up steps for that row. A failure while
    ''' loading, importing or posting marks that row with status 7 and the error, and the loop goes
    ''' on; each follow-up step swallows its own errors. Only a failure outside the row loop is
    ''' rethrown, with an "Import:" prefix, after the wait form is closed.
    ''' </summary>
    Private Sub Import()
        Try
            XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

            If gGeneralConfig Is Nothing Then
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion
            End If
            Dim BLSerie = New CLS_SerieBAL
            Dim BL_OP = New CLS_OperacionBAL
            Dim importRelRemision As Boolean = True

            ' A Zalrevik project is looked up only when one is configured. Any lookup error leaves
            ' ChkProject Nothing, and then ConnectionStringCRM stays String.Empty.
            Dim CheckProjectObj As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            CheckProjectObj.LicenseServiceActive()

            Dim ChkProject As CLS_ProjectInfo = Nothing
            Try
                If gGeneralConfig.IdZalrevikProject > 0 Then
                    ChkProject = CheckProjectObj.GetProject(gGeneralConfig.IdZalrevikProject)
                End If
            Catch ex As Exception
                ChkProject = Nothing
            End Try

            Dim GC As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
            Dim ConnectionStringCRM As String = String.Empty
            With ChkProject
                If ChkProject IsNot Nothing Then
                    ConnectionStringCRM = SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                End If
            End With

            Dim isLastVisibleRow As Boolean = False

            Counter = 1
            Dim dv As DataView = Me.XtraImportCFDGrid1.ValidateFilesGridView.DataSource
            Total = 0
            ' Total feeds the "n of m" caption: every row of the table when forcing, otherwise
            ' only rows already marked IsValid = True. For example, 10 rows with 7 valid give
            ' "Importando factura 1 de 7", or "1 de 10" when forced.
            If Forzar = True Then
                Total = dv.Table.Rows.Count
            Else
                Total = dv.Table.Select("IsValid = True").Length
            End If

            SplashScreenManager1.ShowWaitForm()

            ImportCFDBAL.LoadSupplierInfo()
            Do While Not isLastVisibleRow
                Dim dr As DataRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow()
                ' A focused handle with no DataRow, such as a group row, is stepped over. If
                ' MoveNext leaves focus on the same handle, the loop exits instead of spinning
                ' forever.
                If dr Is Nothing Then
                    Dim rowHandle As Integer = XtraImportCFDGrid1.ValidateFilesGridView.FocusedRowHandle
                    isLastVisibleRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    If XtraImportCFDGrid1.ValidateFilesGridView.FocusedRowHandle = rowHandle Then Exit Do
                    Continue Do
                End If

                SplashScreenManager1.SetWaitFormCaption(String.Format("Importando factura {0} de {1}", Counter, Total))
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                Dim CFDFileName As String = dr("CFDFileName").ToString.Trim
                Dim CFDVersion As String = dr("Version").ToString.Trim
                Dim res As Integer = 0
                Try
                    Dim loadComprobanteObj = Nothing
                    Dim Intento As Integer = 0
                    ' Up to two load attempts. When the first fails, the file is rewritten from
                    ' the cleaned XML text stored in the row and loading is tried again. If both
                    ' fail, loadComprobanteObj stays Nothing and is still passed to
                    ' IsValidForImport.
                    While Intento < 2
                        Try
                            loadComprobanteObj = ImportCFDBAL.LoadComprobante(CFDFileName, CFDVersion)
                            Exit While
                        Catch ex As Exception
                            If (dr IsNot Nothing AndAlso Not String.IsNullOrEmpty(dr("CFDXMLString").ToString)) Then
                                CLS_FileAccess.WriteTextFile(CFDFileName, ImportCFDBAL.EliminaCaracteresEspeciales(dr("CFDXMLString")))
                            End If
                        End Try

                        Intento = Intento + 1
                    End While

                    ' Valida el XML
                    Dim ValidateImport As Boolean = ImportCFDBAL.IsValidForImport(loadComprobanteObj, dr, res, Forzar, importRelRemision, Me)
                    ' Or rather than OrElse makes no difference here since both sides are plain
                    ' Booleans; a forced run imports rows that validation rejected.
                    If ValidateImport Or Forzar Then
                        Try
                            ' If the XML file is no longer on disk, it is recreated from the
                            ' stored text as UTF-8 bytes before ImportCFD reads it by path.
                            If Not System.IO.File.Exists(CFDFileName) Then
                                Dim encoding As New UTF8Encoding
                                Dim data As Byte() = encoding.GetBytes(dr("CFDXMLString").ToString)
                                CLS_FileAccess.WriteFile(CFDFileName, data)
                            End If

                            ' Posting, status 7 and the Zalrevik steps run only when ImportCFD
                            ' reports success. When it returns False nothing in this block marks
                            ' the row, and the follow-up steps below still run.
                            If ImportCFDBAL.ImportCFD(CFDFileName, CFDVersion, dr, "1", importRelRemision, Me) Then

                                ' Primero Valida si es Factura o Nota de Crédito
                                Dim InvoiceSeries As CLS_SerieInfo = BLSerie.GetSeriesBySerie(dr("Serie").ToString.Trim)

                                Try
                                    'CxC Contabilizar
                                    If gGeneralConfig.CxCContabilizaAutomatica AndAlso CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Ingreso Then
                                        Dim msg As String = ""
                                        Dim BLC As New CLS_ContabilizaBAL
                                        Dim LaOperacion As String = BL_OP.GetOperacionByFolioNumber(InvoiceSeries, dr("Folio").ToString.Trim)

                                        Dim LaserieId As Integer = InvoiceSeries.BookId

                                        Dim Nfolio As String = dr("Folio").ToString.Trim

                                        Dim Factura_A_CONTABILIZAR = BLC.ObtenInfoFACTURA(InvoiceSeries.Serie, Nfolio)
                                        'FACTURA
                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(InvoiceSeries.OperationType).TipoCfd = TypeCFD.Ingreso Then

                                            msg = BLC.ContabilizaFactura("F", Factura_A_CONTABILIZAR)
                                            MessageBox.Show("CxC Contabilización Factura: " & msg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                        'NOTA DE CREDITO
                                        If (New CLS_TipoComprobanteBAL).GetTipoComprobante(InvoiceSeries.OperationType).TipoCfd = TypeCFD.Egreso Then
                                            msg = BLC.ContabilizaNotaDeCredito("N", Factura_A_CONTABILIZAR)
                                            MessageBox.Show("CxC Contabilización Nota de Crédito: " & msg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' Any posting error is replaced by a fixed message and travels
                                    ' through the rethrow below to the row-level Catch. That Catch
                                    ' marks the row failed and skips the follow-up steps and the
                                    ' Counter increment.
                                    Throw New Exception("No fue posible contabilizar factura")
                                End Try

                                ' Status 7 with True marks the row as imported; reached only after
                                ' posting succeeded or was not required.
                                ImportCFDBAL.SetVerificationStatus(dr, 7, True, "Documento importado correctamente")


                                'Enviar acuse a Zalrevik
                                If gGeneralConfig IsNot Nothing Then
                                    ' Sends to Zalrevik only when a project is configured and
                                    ' automatic sending is on. The category follows the direction;
                                    ' any other direction sends nothing.
                                    If gGeneralConfig.IdZalrevikProject > 0 AndAlso
                                        gGeneralConfig.IsAutomaticSending2Zalrevik = True Then

                                        Dim uuid As String = dr("UUID")
                                        Dim invoiceDate As DateTime = dr("InvoiceDate")

                                        Select Case m_CFDDirection
                                            Case CLS_ComprobanteInfo.eCFDDirection.Ingreso
                                                GC.StartImportation(uuid, ConnectionStringCRM, "Clientes")
                                            Case CLS_ComprobanteInfo.eCFDDirection.Egreso
                                                GC.StartImportation(uuid, ConnectionStringCRM, "Proveedores")
                                            Case CLS_ComprobanteInfo.eCFDDirection.Nomina
                                                GC.StartImportation(uuid, ConnectionStringCRM, "Recibos de Nómina")
                                        End Select


                                        'Borrar en datacore si el comprobante se cancelo

                                        If dr("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                            Dim CancelaEnGemela As New CLS_Invoices
                                            CancelaEnGemela.CancelarFacturaImportada(uuid, invoiceDate)
                                            Dim SeCancelo As Boolean = CancelaEnGemela.GetSeCancelo
                                            If SeCancelo Then
                                                Dim GCBitacorita As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                Dim GC_INT As New CLS_Interface2Zalrevik
                                                Select Case m_CFDDirection
                                                    Case CLS_ComprobanteInfo.eCFDDirection.Ingreso
                                                        GC_INT.StartCancelacion(uuid, ConnectionStringCRM, SplashScreenManager1, "Clientes", 1)
                                                    Case CLS_ComprobanteInfo.eCFDDirection.Egreso
                                                        GC_INT.StartCancelacion(uuid, ConnectionStringCRM, SplashScreenManager1, "Proveedores", 1)
                                                    Case CLS_ComprobanteInfo.eCFDDirection.Nomina
                                                        GC_INT.StartCancelacion(uuid, ConnectionStringCRM, SplashScreenManager1, "Recibos de Nómina", 1)
                                                End Select

                                                Dim gMaestraOBJ As New Business.CLS_gMaestraBAL
                                                Dim gMInfo As New Entity.CLS_gMaestraInfo
                                                gMInfo = gMaestraOBJ.GetEntityObjectsByUUID(dr("UUID"), ConnectionStringCRM)
                                                If gMInfo IsNot Nothing AndAlso gMInfo.ID > 0 Then

                                                    gMInfo.Cancelado = True
                                                    gMInfo.Informacion = "Cancelado"

                                                    gMaestraOBJ.Save(gMInfo, Nothing, Nothing, ConnectionStringCRM)


                                                    CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", gMInfo.Serie, gMInfo.Folio), "", 0, "Válido", gMInfo.Origen, "")
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                                'Termina el acuse a Zalrevik

                            End If
                        Catch ex As Exception
                            ' Rethrown with only the message, so the row-level Catch records it as
                            ' the row's failure.
                            Throw New Exception(ex.Message)
                        End Try


                        Try
                            ' ValInterna holds a 1-based position in the "ValInterna" procedure
                            ' list; "0", "-1" and empty mean off. For example, "2" runs usp_ plus
                            ' the name of the second entry with @NUMDOC set to the row's NUM_DOC.
                            ' Its @VAL output, or "0" when null, is passed to
                            ' ImportCFDBAL.ValInterna. Errors here are swallowed.
                            If gGeneralConfig.ValInterna IsNot Nothing Then
                                If (gGeneralConfig.ValInterna <> "0" AndAlso
                                gGeneralConfig.ValInterna <> "-1" AndAlso
                                gGeneralConfig.ValInterna <> "") Then
                                    Dim proceduresLis As New List(Of CLS_ProceduresDbInfo)
                                    Dim proceduresDbBAL As New CLS_ProceduresDbBAL
                                    proceduresLis = proceduresDbBAL.GetEntityLists("ValInterna")
                                    Dim parametros As New Hashtable
                                    Dim parametrosOutPut As New Hashtable
                                    parametros.Add("@NUMDOC", dr("NUM_DOC"))
                                    parametrosOutPut.Add("@VAL", 0)
                                    SqlHelper.ExecuteStoredProcedure("usp_" & proceduresLis(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, parametros, parametrosOutPut, SystemConnectionString, 0)
                                    ImportCFDBAL.ValInterna(If(IsDBNull(parametrosOutPut("@VAL")), "0", parametrosOutPut("@VAL")), dr("NUM_DOC"))
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' Each remaining step has its own empty Catch, so one step failing neither
                        ' stops the next nor marks the row failed.
                        Try
                            ImportCFDBAL.ValInternaNH(dr)
                        Catch ex As Exception

                        End Try

                        'Actualiza las listas del emisor
                        Try
                            ' The issuer's list ids are joined with commas, so {3, 7, 12} becomes
                            ' "3,7,12", and attached to the row's NUM_DOC.
                            Dim lista = ImportCFDBAL.ListasRFC(dr("EmisorRFC"))
                            If lista IsNot Nothing AndAlso lista.Count > 0 Then
                                Dim listaStrArr As String = ""
                                For Each idLista As Integer In lista
                                    listaStrArr += IIf(listaStrArr.Length = 0, "", ",") + idLista.ToString
                                Next

                                Try
                                    ImportCFDBAL.UpdInLista(listaStrArr, dr("NUM_DOC"))
                                Catch ex As Exception

                                End Try
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            Dim oInvoices As New CLS_Invoices
                            oInvoices.ValidarContraElSATSinMsj(dr("NUM_DOC"), dr("ResultMessage"))
                        Catch ex As Exception

                        End Try


                        Try
                            Dim oCLS_ComprobanteBAL As New CLS_ComprobanteBAL
                            oCLS_ComprobanteBAL.SetEstatusIni(Convert.ToInt32(dr("NUM_DOC")))
                        Catch ex As Exception

                        End Try
                        ' Counter advances only for rows that went through import, keeping the
                        ' caption in step with a non-forced Total.
                        Counter += 1
                    End If
                Catch ex As Exception
                    ' Marks the row failed with status 7 and the error prefixed by "Importación:";
                    ' the loop then continues with the next row.
                    ImportCFDBAL.SetVerificationStatus(dr, 7, False, String.Format("Importación: {0}", ex.Message))
                Finally
                    ' Last-row state is taken before MoveNext so the final row still gets its
                    ' turn; DoEvents lets the grid and wait form repaint between rows.
                    isLastVisibleRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    Application.DoEvents()
                    RefreshdtCFDIn(dv.Table, CFDFileName)
                End Try
            Loop
        Catch ex As Exception
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Throw New Exception(String.Format("Import: {0}", ex.Message))
        End Try

        ' Closed outside the loop's Try; any error from closing is ignored, since an earlier path
        ' may already have closed it.
        Try
            SplashScreenManager1.CloseWaitForm()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every dtCFDIn row whose FileName matches with the values in the first row of
    ''' dtCFDInRows, the shape a one-row validation returns. dtCFDInRows must hold a row whenever a
    ''' match exists, and Complemento is copied only if the source has that column. FileName goes
    ''' into the filter unescaped, which relies on the loaders having stripped apostrophes.
    ''' </summary>
    Private Sub RefreshdtCFDIn(dtCFDInRows As DataTable, FileName As String)
        If dtCFDInRows IsNot Nothing Then
            Dim RowsToUpdate As DataRow() = dtCFDIn.[Select](String.Format("Filename = '{0}'", FileName))
            For Each row As DataRow In RowsToUpdate
                row("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                row("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                row("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                row("Folios") = dtCFDInRows.Rows(0)("Folios")
                row("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                row("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                row("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                row("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                row("Version") = dtCFDInRows.Rows(0)("Version")
                row("Imported") = dtCFDInRows.Rows(0)("Imported")
                row("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                row("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                row("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                row("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                row("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                row("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                row("Serie") = dtCFDInRows.Rows(0)("Serie")
                row("Folio") = dtCFDInRows.Rows(0)("Folio")
                row("UUID") = dtCFDInRows.Rows(0)("UUID")
                row("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                row("Currency") = dtCFDInRows.Rows(0)("Currency")
                row("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                row("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                row("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
                If dtCFDInRows.Columns.Contains("Complemento") Then
                    row("Complemento") = dtCFDInRows.Rows(0)("Complemento")
                End If
            Next
        End If
    End Sub

    Private Function MessageBoxControler(MessageString As String) As String
        If Not m_AutoProcess Then
        End If
    End Function

    ''' <summary>
    ''' Adds each top-level *.xml file as a row unless a row with the same CfdFileName already
    ''' exists, so scanning the same folder twice adds nothing new. File names containing
    ''' apostrophes are renamed on disk first. An invalid folder or any other error is rethrown with
    ''' a prefixed message, and Finally closes the wait form either way.
    ''' </summary>
    Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        Try
            If (Not String.IsNullOrEmpty(InputDirectory)) AndAlso (Directory.Exists(InputDirectory)) Then
                Dim CFDFiles() As String = IO.Directory.GetFiles(InputDirectory, "*.xml")
                If (CFDFiles IsNot Nothing) AndAlso (CFDFiles.Length > 0) Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim rc As Integer = 1

                    For Each FileNam As String In CFDFiles
                        If My.Computer.FileSystem.GetName(FileNam).Contains("'") Then
                            Dim file = My.Computer.FileSystem.GetName(FileNam)
                            My.Computer.FileSystem.RenameFile(FileNam, file.Replace("'", ""))
                            FileNam = IO.Path.Combine(IO.Path.GetDirectoryName(FileNam), file.Replace("'", ""))
                        End If
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", rc, CFDFiles.Length))
                        SplashScreenManager1.SetWaitFormDescription(FileNam & "...")
                        ' Quotes are doubled for the Select expression, where '' stands for one
                        ' apostrophe inside a quoted value.
                        Dim vFilter As String = String.Format("{0}='{1}'", "CfdFileName", FileNam.Replace("'", "''"))
                        Dim FilterResult As DataRow() = dtCFDIn.[Select](vFilter)
                        If (FilterResult IsNot Nothing) AndAlso (FilterResult.Length = 0) Then
                            Dim f As New FileInfo(FileNam)
                            If f.Exists Then
                                Dim r As DataRow = dtCFDIn.NewRow
                                r("CfdFileName") = FileNam
                                If dtCFDIn.Columns.Contains("FileName") Then
                                    r("FileName") = f.Name
                                End If
                                r("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(f.FullName, Nothing)

                                dtCFDIn.Rows.Add(r)
                            End If
                        End If
                        rc += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies the file into TargetDirectory, creating the folder if needed and replacing a file of
    ''' the same name. The case-insensitive comparison skips the copy when source and destination
    ''' are the same path, since deleting the destination first would delete the source. A missing
    ''' source or empty target does nothing; other errors are rethrown with a prefix.
    ''' </summary>
    Public Sub CopyFileToDirectory(FileName As String, TargetDirectory As String)
        Try
            If (Not String.IsNullOrEmpty(TargetDirectory) And IO.File.Exists(FileName)) Then
                Dim oFile As New System.IO.FileInfo(FileName)
                If (Not IO.Directory.Exists(TargetDirectory)) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If
                Dim NewFilePath As String = System.IO.Path.Combine(TargetDirectory, oFile.Name)
                If String.Compare(FileName, NewFilePath, True) <> 0 Then
                    If IO.File.Exists(NewFilePath) Then
                        IO.File.Delete(NewFilePath)
                    End If
                    IO.File.Copy(FileName, NewFilePath)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves both paths to full form, trims trailing separators and appends exactly one, then
    ''' tests the prefix case-insensitively. The appended separator keeps C:\in\FTPX from counting
    ''' as inside C:\in\FTP, and C:\in\FTP\..\x resolves to C:\in\x\ and fails.
    ''' </summary>
    Private Shared Function IsPathInsideDirectory(targetPath As String, baseDirectory As String) As Boolean
        Dim fullBase As String = System.IO.Path.GetFullPath(baseDirectory).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Dim fullTarget As String = System.IO.Path.GetFullPath(targetPath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function
    Private Sub EviaAcuseAProveedores()
        Try
            SetProgramMessage("Enviando acuse a proveedores...")
            Dim ImportedFilterResult As DataRow() = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "",
                                                                                          DataViewRowState.CurrentRows)
            Dim Sendanyway As Boolean = False
            If (ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0) Then
                Sendanyway = True
            Else

                If Not m_AutoProcess Then
                    If MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Sendanyway = True
                    End If
                End If

            End If

            If ((ImportedFilterResult IsNot Nothing) AndAlso (ImportedFilterResult.Length > 0)) OrElse (Sendanyway) Then
                Dim BLImportCFD = New CLS_ImportCFD()
                Dim CountAcuse As Integer = BLImportCFD.EnviaAcuseAProveedores(ImportCFDBAL.ImportCFDXMLTable)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends one line per message to ValidaNetLog.txt, a relative path resolved against the
    ''' current working directory; write failures are ignored so logging cannot break the caller.
    ''' </summary>
    Private Sub SaveLog(ByVal msg As String)
        Try
            IO.File.AppendAllLines("ValidaNetLog.txt", New String() {msg})
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
