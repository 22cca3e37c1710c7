' Loads CFD invoice XML files into a DataTable, checks them against SAT requirements, imports the
' accepted ones, optionally passes them to Zalrevik, mails results to suppliers and an
' administrator, and saves the import session. InitData builds a new CLS_ImportCFDBAL for the
' selected status and binds its ImportCFDXMLTable (kept in dtCFDIn) to the grid and its
' ProgressTable to the progress control, so every later step reads and writes those same rows. The
' ribbon handlers share the bEnableEvents flag: each one runs only while it is True and sets it
' False until its Finally block. The intended order is load or pick files, Validate, Import, send
' results, then SaveAndFinish. StartProcess runs that chain in one click, and FormClosing saves a
' session that still has unsaved changes.
Imports Evrera = LORVAVEX.EVRERA
Imports Minetra = LORVAVEX.MINETRA
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraBars
Imports System.IO
Imports System.Text
Imports System.ServiceModel
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.CONTROLS
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CLS_GeneralConfigBAL = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
Imports CLS_ComprobanteBAL = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL

Public Class xCUS010010

#Region "Private variables"
    ''' <summary>
    ''' Created by SimpleButtonFiltrar_Click only when a status other than index 0 is filtered and
    ''' the grid has no "CheckMarkSelection" column yet. The delete handler passes it to
    ''' DeleteInvalidSelection and clears it in its Finally block.
    ''' </summary>
    Private TempGridCheckMarksSelection As Minetra.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Replaced on every InitData call. It owns the bound ImportCFDXMLTable and the ProgressTable,
    ''' so code after Load always works against the most recent instance and its rows.
    ''' </summary>
    Private ImportCFDBAL As Minetra.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once in Load and kept for the life of the form. It deletes checked rows and mails
    ''' results to suppliers.
    ''' </summary>
    Private importCFD As CLS_ImportCFD
    ''' <summary>
    ''' The same table object as ImportCFDBAL.ImportCFDXMLTable, bound to the grid. File loading
    ''' adds rows here, and Validate only handles focused rows whose Table is this instance.
    ''' </summary>
    Private dtCFDIn As System.Data.DataTable
    ''' <summary>
    ''' Set True only after SaveAndFinishSesion returns without an exception.
    ''' EnableValidationButtons resets it when the grid is empty, and FormClosing reads it to decide
    ''' whether to save first.
    ''' </summary>
    Private SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Defaults to False. When True, Validate copies each valid XML, and its PDF if present, into
    ''' an FTP\&lt;EmisorRFC&gt; folder beside the source file.
    ''' </summary>
    Public ActivarFTP As Boolean = False


    ''' <summary>
    ''' Passed to each new CLS_ImportCFDBAL, used as the direction combo's index, and used to pick
    ''' the Zalrevik branch in Import. Only FacturasRecibidas enables the supplier-response button.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Private m_CFDImportStatus As eImportStatusCFD
    ''' <summary>
    ''' When True, informational messages and yes/no questions are skipped, FormClosing saves
    ''' without asking, and Load may start processing on its own.
    ''' </summary>
    Private m_AutoProcess As Boolean = False
#End Region

#Region "Properties"
    ''' <summary>
    ''' Read by InitData, so it must be set before the form loads or before the next InitData call
    ''' to take effect.
    ''' </summary>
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


    ''' <summary>
    ''' Load checks this only once, so it has to be set before the form is shown for the automatic
    ''' start to happen.
    ''' </summary>
    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(ByVal value As Boolean)
            m_AutoProcess = value
        End Set
    End Property

#End Region

#Region "Private Overrided Methods"
    ''' <summary>
    ''' Acts only when the session is unsaved and the grid has rows. Pending changes lead to a
    ''' question, or to a silent save under AutoProcess. With no pending changes the session is
    ''' still saved. PerformClick goes through the save handler, which does nothing while
    ''' bEnableEvents is False.
    ''' </summary>
    Private Sub xFEC610014_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not SessionHasBeenSaved AndAlso XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            ' GetChanges returns only added, modified or deleted rows, or Nothing when there are
            ' none. The cast relies on InitData having bound a DataTable to the grid.
            Dim dt As DataTable = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                If Not AutoProcess Then
                    ' Answering No sets e.Cancel so the form stays open. Yes saves, and closing
                    ' then continues.
                    If System.Windows.Forms.MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                    Else
                        SaveAndFinishBarLargeButtonItem.PerformClick()
                    End If
                Else
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                End If


            Else
                ' With no pending row changes (Nothing or an empty change set), the session is
                ' still saved before the form closes.
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If

        End If

    End Sub

    ''' <summary>
    ''' The body runs once, guarded by bStart, and only when events are enabled. The status combo is
    ''' filled from [Enum].GetNames, and its selected index is later cast back to eImportStatusCFD
    ''' by InitData and Validate.
    ''' </summary>
    Private Sub xFEC610014_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                MyBase.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = MyBase.Name
                Try
                    importCFD = New CLS_ImportCFD
                    ' The reception-interface configuration is loaded on every first load. Under
                    ' AutoProcess, a Nothing result shows a warning and closes the form.
                    gInterfaseBetaConfig = (New CLS_InterfaseBetaConfigBAL).LoadConfiguration()
                    For Each Val As String In [Enum].GetNames(GetType(eImportStatusCFD))
                        ComboBoxEditStatus.Properties.Items.Add(Val)
                    Next
                    ComboBoxEditStatus.SelectedIndex = 0

                    ' InitData resets bEnableEvents to True in its Finally block. That is why the
                    ' StartProcess click below passes that handler's guard even though Load set
                    ' the flag to False.
                    InitData(ComboBoxEditStatus.SelectedIndex)

                    If AutoProcess Then
                        If gInterfaseBetaConfig IsNot Nothing Then
                            If gInterfaseBetaConfig.AutoStart Then
                                ' Runs the whole validate, import, send and save chain without any
                                ' user action when AutoStart is set.
                                StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            MessageBox.Show("No se ha configurado [Interfaz Recepcion].", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Me.Close()
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610012.Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    MyBase.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds each picked file as a new row: the full path goes in CFDFileName, the bare name in
    ''' FileName (if that column exists) and the XML text in CFDXMLString. No duplicate check is
    ''' made, so picking the same file twice adds two rows. The directory loader skips paths already
    ''' present.
    ''' </summary>
    Private Sub FileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                For Each NewFileName In Minetra.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
                    ' Empty names and paths that no longer exist are skipped silently. The other
                    ' picked files are still added.
                    If Not String.IsNullOrEmpty(NewFileName) Then
                        Dim FileInfo As FileInfo = New FileInfo(NewFileName)
                        If FileInfo.Exists Then
                            Dim dr As DataRow = dtCFDIn.NewRow

                            dr("CFDFileName") = NewFileName
                            If dtCFDIn.Columns.Contains("FileName") Then
                                dr("FileName") = FileInfo.Name
                            End If

                            dr("CFDXMLString") = Minetra.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(NewFileName, Nothing)
                            ' Adding to the bound table shows the row in the grid at once through
                            ' data binding.
                            dtCFDIn.Rows.Add(dr)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format("SelectFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DirectoryBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                ' A cancelled folder picker returns an empty path and nothing is loaded. An
                ' invalid folder makes LoadFilesFromDirectory throw, and the Catch below reports
                ' it.
                Dim TempDirectory As String = Minetra.WinForms.Common.Classes.CLS_Directory.SelectPath()
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(TempDirectory) Then
                    LoadFilesFromDirectory(TempDirectory)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Needs a business object with at least one row. It validates through this form's Validate and
    ''' imports through the business layer's ImportCFDs_MultiRFC, not the row-by-row Import sub. It
    ''' then mails suppliers and the administrator and saves the session.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    ' Calls this class's own Validate sub, which hides the inherited Form.Validate
                    ' of the same name.
                    Validate()

                    SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs_MultiRFC()

                    SetProgramMessage("Enviando resultados a los proveedores...")
                    SendResponseToSuppliers()

                    SetProgramMessage("Enviando resultados al Administrador...")
                    SendReportToAdministrator()

                    ' The save handler only runs while bEnableEvents is True. The flag is raised
                    ' just for that click and lowered again so that this handler's Finally block
                    ' restores it as usual.
                    bEnableEvents = True
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    bEnableEvents = False
                End If

                ' CloseWhenFinish closes the form even when there were no rows to process.
                If Not gInterfaseBetaConfig Is Nothing AndAlso gInterfaseBetaConfig.CloseWhenFinish Then
                    Me.Close()
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs only when rows are loaded. After validation it recomputes the enabled buttons, because
    ''' IsValid and Imported values decide whether Import and SendResponse are available.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    ' Centers the progress control before showing it. Its values come from the
                    ' bindings to ProgressTable made in InitData.
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    SetProgramMessage("Validando facturas...")
                    Validate()

                    EnableValidationButtons()
                    If Not AutoProcess Then
                        MessageBox.Show("Proceso de validación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                ' The progress control is hidden and Validate's wait form closed even when
                ' validation throws.
                XtraProgressControl1.Visible = False
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks the grid with the private Import sub, which uses its own wait form. The Finally block
    ''' closes that wait form if an exception left it open.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True

                    SetProgramMessage("Importando documentos...")
                    Import()

                    ' Repaints the grid so status and message columns written during the import
                    ' become visible.
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                    If Not AutoProcess Then
                        MessageBox.Show("Proceso de importación completado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not AutoProcess Then
                        MessageBox.Show("Primero debe especificar los arcivos a validar")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Suppliers are mailed in interactive mode so the sent count is reported. The administrator
    ''' report uses the default non-interactive mode and shows no count.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                SendResponseToSuppliers(True)
                SendReportToAdministrator()
            Catch ex As Exception
                MessageBox.Show(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The session is only flagged as saved when SaveAndFinishSesion completes. If it throws,
    ''' FormClosing will try to save again.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Guardando y terminando esta sesion...")

                ImportCFDBAL.SaveAndFinishSesion()
                SessionHasBeenSaved = True

                If Not AutoProcess Then
                    MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                ' Processes pending window messages so the refreshed grid paints before the
                ' handler returns.
                Application.DoEvents()

            Catch ex As Exception
                MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes checked rows only when the status filter text equals the Pendientes enum name.
    ''' DeleteInvalidSelection returns how many rows it removed, and 0 leads to the advice to save
    ''' first. Afterwards the data is rebuilt for the current filter.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")

                If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    ' EditValue holds the item text added from [Enum].GetNames in Load, so the
                    ' comparison is made against the enum name.
                    If ComboBoxEditStatus.EditValue = eImportStatusCFD.Pendientes.ToString Then
                        If importCFD.DeleteInvalidSelection(TempGridCheckMarksSelection, XtraProgressControl1) > 0 Then
                            If Not AutoProcess Then
                                MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            If Not AutoProcess Then
                                MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If
                    End If
                End If

                ' Runs whether or not anything was deleted, so the grid always reloads from a new
                ' business object for the selected status.
                InitData(ComboBoxEditStatus.SelectedIndex)
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
                ' Check marks are cleared after every attempt, successful or not.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub

    Private Sub ReportBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(String.Format("ReportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' InitData overwrites this text with the configured ImportedDirectory, so a chosen folder is
    ''' used by the web service validation only until the next reload.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            MyBase.Cursor = Cursors.WaitCursor
            Try
                ProcessedPathButtonEdit.Text = Minetra.WinForms.Common.Classes.CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                MyBase.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recomputes which ribbon actions apply each time the grid control reports a new data source.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(sender As System.Object, e As System.EventArgs) Handles XtraImportCFDGrid1.DataSourceChanged
        EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Keeps the progress control centered after the user finishes resizing the form.
    ''' </summary>
    Private Sub xFEC610014_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        RelocateProgressControl()
    End Sub

    ''' <summary>
    ''' Reloads for the selected status. Index 0 disables deletion and removes the check-mark column
    ''' if present. Any other index enables deletion and attaches a check-mark selection once, when
    ''' the column is not there yet.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(ComboBoxEditStatus.SelectedIndex)

        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
            Dim cmsGridColumn As New GridColumn
            ' ColumnByFieldName returns Nothing when there is no such column, and
            ' Contains(Nothing) is False, so nothing is removed in that case. The GridColumn
            ' created on the line before is discarded.
            cmsGridColumn = XtraImportCFDGrid1.ValidateFilesGridView.Columns.ColumnByFieldName("CheckMarkSelection")
            If XtraImportCFDGrid1.ValidateFilesGridView.Columns.Contains(cmsGridColumn) Then
                XtraImportCFDGrid1.ValidateFilesGridView.Columns.Remove(cmsGridColumn)
            End If
        Else
            EliminarBarLargeButtonItem.Enabled = True
            Dim cmsGridColumn As New GridColumn
            cmsGridColumn = XtraImportCFDGrid1.ValidateFilesGridView.Columns.ColumnByFieldName("CheckMarkSelection")
            If Not XtraImportCFDGrid1.ValidateFilesGridView.Columns.Contains(cmsGridColumn) Then
                TempGridCheckMarksSelection = New Minetra.WinForms.Common.GridCheckMarksSelection(XtraImportCFDGrid1.ValidateFilesGridView)
            End If
        End If

    End Sub

#End Region

#Region "Private Buttons Methods"
    ''' <summary>
    ''' Unlike the other handlers it sets no wait cursor, but it still restores the default cursor
    ''' and the event flag in Finally.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                XtraImportCFDGrid1.PrintRowValidation()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region

#Region "Private Methods"


    ''' <summary>
    ''' Every action starts enabled when the grid has at least one data row. Import and SendResponse
    ''' are then narrowed by the business table's contents, so an empty grid leaves all five actions
    ''' disabled.
    ''' </summary>
    Private Sub EnableValidationButtons()
        ValidateBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ImportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SendResponseBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        ReportBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0
        SaveAndFinishBarLargeButtonItem.Enabled = XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0

        If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing Then
            ' The comparison "IsValid = 0 or IsValid = 1" excludes DBNull, so only rows that have
            ' been validated count. Example: three rows loaded but never validated give an empty
            ' array, and Import stays disabled.
            Dim pendings() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = Not pendings Is Nothing AndAlso pendings.Length > 0

            Dim TempArray() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            ' Validate sets Imported to 0, so after validation received invoices
            ' (FacturasRecibidas) can already send responses. Other directions never enable this
            ' button.
            SendResponseBarLargeButtonItem.Enabled = (CFDDirection = Facturak.CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas) AndAlso Not TempArray Is Nothing AndAlso TempArray.Length > 0
        End If

        ' An empty grid starts a new session, so the unsaved-session check in FormClosing applies
        ' again.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            SessionHasBeenSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Rows with Imported 0 or 1 count as processed. With none, the user may still choose to send
    ''' results, while AutoProcess skips sending. The whole table is handed to
    ''' importCFD.SendResultsToSuppliers, and the sent count is shown only in interactive mode.
    ''' </summary>
    Private Sub SendResponseToSuppliers(Optional ByVal InteractiveMode As Boolean = False)
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            Dim TempArray() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SaveResults As Boolean = False
            If TempArray IsNot Nothing AndAlso TempArray.Length > 0 Then
                SaveResults = True
            Else
                If Not AutoProcess AndAlso System.Windows.Forms.MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", _
                                                "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SaveResults = True
                End If
            End If

            ' AndAlso binds tighter than OrElse. SaveResults is already True whenever the array
            ' has rows, so the test reduces to SaveResults.
            If TempArray IsNot Nothing AndAlso TempArray.Length > 0 OrElse SaveResults Then
                Dim SenMailSuccessCount As Integer = importCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If SenMailSuccessCount > 0 Then
                        If Not AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", SenMailSuccessCount), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Not AutoProcess Then
                MessageBox.Show(String.Format("SendResponseToSuppliers: {0}", ex.Message))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same processed-row test and the same question as the supplier sender. The report
    ''' goes through ImportCFDBAL.SendResultsToAdmin to the EmailForResults address of the
    ''' reception-interface configuration. If that configuration is Nothing, the resulting exception
    ''' is handled by the Catch below.
    ''' </summary>
    Private Sub SendReportToAdministrator(Optional ByVal InteractiveMode As Boolean = False)
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            Dim TempArray() As DataRow = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows)
            Dim SaveResults As Boolean = False
            If TempArray IsNot Nothing AndAlso TempArray.Length > 0 Then
                SaveResults = True
            Else
                If Not AutoProcess AndAlso System.Windows.Forms.MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", _
                                                "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    SaveResults = True
                End If
            End If

            If TempArray IsNot Nothing AndAlso TempArray.Length > 0 OrElse SaveResults Then
                Dim SenMailSuccessCount As Integer = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If SenMailSuccessCount > 0 Then
                        If Not AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", SenMailSuccessCount), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' In AutoProcess, errors go to the Windows Application event log as Error
            ' entries under source "Minetra". The supplier sender drops them silently.
            If Not AutoProcess Then
                MessageBox.Show(String.Format("SendReportToAdministrator: {0}", ex.Message))
            Else
                CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the control's top-left corner 30 pixels left of and above the form's center. Example:
    ''' an 800×600 form gives (370, 270). An 801-wide form gives 370.5, which CInt rounds to the
    ''' even value 370. Forms 60 pixels or smaller in either size are left unchanged.
    ''' </summary>
    Public Sub RelocateProgressControl()
        If Me.Width > 60 AndAlso Me.Height > 60 Then
            Dim NewLocation As New Point(CInt(Me.Width / 2 - 30), CInt(Me.Height / 2 - 30))
            XtraProgressControl1.Location = NewLocation
        End If
    End Sub

    ''' <summary>
    ''' Id is the status combo index, cast to eImportStatusCFD. Steps: refresh buttons, fill the
    ''' direction combo, load the general configuration if needed, build a new business object, bind
    ''' its table, load the configured input folder, and rebind progress. Finally always sets
    ''' bEnableEvents to True, even when the caller had lowered it.
    ''' </summary>
    Public Sub InitData(ByVal Id As Integer)
        Try
            ' Runs before the new business object exists, so it still sees the previous
            ' ImportCFDBAL, or Nothing on the first call.
            EnableValidationButtons()

            Dim names() As String
            names = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ImportDirectionComboBoxEdit.Properties.Items.Clear()

            For Each ComboBoxItemImportDirection As String In names
                ImportDirectionComboBoxEdit.Properties.Items.Add(ComboBoxItemImportDirection)
            Next
            ' The enum value is used directly as the list position among the enum names just
            ' added.
            ImportDirectionComboBoxEdit.SelectedIndex = CFDDirection

            SetProgramMessage("Se carga la configuración general...")
            ' The general configuration is loaded lazily, once, and then reused by this form and
            ' by Validate and Import.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If

            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory

            SetProgramMessage("Cargando variables globales...")
            ' A new instance with a new table replaces the previous rows in the grid. The
            ' processed-path text set just above is passed in.
            ImportCFDBAL = New Minetra.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL(CFDDirection, ProcessedPathButtonEdit.Text, CType(Id, eImportStatusCFD))

            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable

            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn
            ' Input-folder files are loaded by the business layer, not by this form's
            ' LoadFilesFromDirectory, so no wait form is shown for them.
            If Directory.Exists(gGeneralConfig.ImportInputDirectory) Then
                ImportCFDBAL.LoadFilesFromDirectory(gGeneralConfig.ImportInputDirectory)
            End If

            ' Bindings are cleared first because adding a second binding for the same property
            ' raises an ArgumentException, and each InitData call rebinds to the new
            ' ProgressTable.
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC610012.InitData: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            MyBase.Cursor = Cursors.Default
            XtraProgressControl1.Visible = False
        End Try
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' With ValidateXMLforWebService off, the business layer checks the whole table in one call.
    ''' With it on, each visible grid row is sent on its own to the service proxy as a one-row
    ''' table. The reply is copied back, then the PDF check, status reset and optional FTP copy
    ''' follow. One licence serial adds a company-name check at the end.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        End If

        If Not gGeneralConfig.ValidateXMLforWebService Then
            ' ValidarSoloEnSAT is handed to the business layer here. In the service branch it
            ' chooses between the SAT-only and the detailed service call.
            ImportCFDBAL.ValidarSoloEnSAT = gGeneralConfig.ValidarSoloEnSAT
            ImportCFDBAL.ValidateSATRequirements()
        Else
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                Dim TempDataTable As DataTable

                Dim proxy As New Minetra.Satelites.Facturak.BusinessLayer.CLS_FacturakServiceProxy
                proxy.ActiveService = proxy.FacturakServiceActive
                ' Starts at the first visible row. The loop reads IsLastVisibleRow before each
                ' MoveNext, so the last row is handled exactly once. i counts every visible row,
                ' including ones skipped below.
                XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
                SplashScreenManager1.ShowWaitForm()
                Dim IsLast As Boolean = False
                Dim i As Integer = 1
                While Not (IsLast)
                    Dim dr As DataRow
                    dr = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                    ' Group rows give no data row, and rows from another table are ignored. Only
                    ' rows of the current dtCFDIn are validated.
                    If dr IsNot Nothing AndAlso dr.Table IsNot Nothing AndAlso dr.Table Is dtCFDIn Then
                        SplashScreenManager1.SetWaitFormCaption((String.Format("Validando factura {0} de {1}", i, XtraImportCFDGrid1.ValidateFilesGridView.RowCount)))
                        SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                        ' Clone copies only the schema. The service gets a fresh one-row table
                        ' built from this row's values, so the grid row changes only through
                        ' RefreshdtCFDIn.
                        Dim TempDT As DataTable = dtCFDIn.Clone
                        Dim TempRow = TempDT.NewRow
                        TempRow("num_doc") = dr("num_doc")
                        TempRow("CreationDate") = dr("CreationDate")
                        TempRow("CFDFileName") = dr("CFDFileName")
                        TempRow("FileName") = dr("FileName")
                        TempRow("CFDStruct") = dr("CFDStruct")
                        TempRow("OriginalString") = dr("OriginalString")
                        TempRow("Certificate") = dr("Certificate")
                        TempRow("Folios") = dr("Folios")
                        TempRow("DigitalSeal") = dr("DigitalSeal")
                        TempRow("BasicContent") = dr("BasicContent")
                        TempRow("IsValid") = dr("IsValid")
                        TempRow("ResultMessage") = dr("ResultMessage")
                        TempRow("Version") = dr("Version")
                        TempRow("Imported") = dr("Imported")
                        TempRow("InvoiceDate") = dr("InvoiceDate")
                        TempRow("EmisorRFC") = dr("EmisorRFC")
                        TempRow("EmisorRazonSocial") = dr("EmisorRazonSocial")
                        TempRow("EmisorEmail") = dr("EmisorEmail")
                        TempRow("ReceptorRFC") = dr("ReceptorRFC")
                        TempRow("ReceptorRazonSocial") = dr("ReceptorRazonSocial")
                        TempRow("Serie") = dr("Serie")
                        TempRow("Folio") = dr("Folio")
                        TempRow("UUID") = dr("UUID")
                        TempRow("TotalAmount") = dr("TotalAmount")
                        TempRow("Currency") = dr("Currency")
                        TempRow("IsResultSent") = dr("IsResultSent")
                        TempRow("IsActive") = dr("IsActive")
                        TempRow("CFDDirection") = dr("CFDDirection")
                        TempRow("CFDXMLString") = dr("CFDXMLString")
                        TempDT.Rows.Add(TempRow)

                        Try

                            If gGeneralConfig.ValidarSoloEnSAT Then
                                ' The direction and status arguments are the combo indexes cast to
                                ' the service's enums, so the combo order has to match those
                                ' enums.
                                TempDataTable = proxy.ValidateSATRequirementsWebService(CType(ImportDirectionComboBoxEdit.SelectedIndex, Minetra.Satelites.Facturak.CLS_ComprobanteInfo.eCFDDirection), _
                                                                      ProcessedPathButtonEdit.Text, _
                                                                      CType(ComboBoxEditStatus.SelectedIndex, Minetra.Satelites.Facturak.FacturakService.eImportStatusCFD), _
                                                                      TempDT)
                            Else

                                TempDataTable = proxy.ValidateSATRequirementsDetallado(CType(ImportDirectionComboBoxEdit.SelectedIndex, Minetra.Satelites.Facturak.CLS_ComprobanteInfo.eCFDDirection), _
                                                                      ProcessedPathButtonEdit.Text, _
                                                                      CType(ComboBoxEditStatus.SelectedIndex, Minetra.Satelites.Facturak.FacturakService.eImportStatusCFD), _
                                                                      TempDT)

                            End If

                            ' The service returns a one-row table, and its first row is copied
                            ' into this grid row only.
                            RefreshdtCFDIn(TempDataTable, New DataRow() {dr})


                            Dim FileName As String = ""

                            ' Expects a PDF next to the XML with the same base name. Example:
                            ' C:\in\A1.xml requires C:\in\A1.pdf. If it is missing, the row is
                            ' marked invalid even when the service accepted it.
                            If gGeneralConfig.IsPDFRequired Then
                                FileName = String.Format("{0}.pdf", System.IO.Path.Combine(System.IO.Path.GetDirectoryName(CType(TempRow("CFDFileName"), String)), System.IO.Path.GetFileNameWithoutExtension(CType(TempRow("CFDFileName"), String))))
                                If Not System.IO.File.Exists(FileName) Then
                                    dr("IsValid") = False
                                    dr("ResultMessage") = "PDF No Se recibio con el mismo nombre del XML"
                                End If
                            End If

                            ' Imported = 0 marks the row as validated but not imported.
                            ' EnableValidationButtons counts it as processed, and a cleared
                            ' IsResultSent means its result still has to be mailed.
                            dr("Imported") = 0
                            dr("IsResultSent") = DBNull.Value

                            ' CBool on a DBNull IsValid throws, and the Catch below then marks the
                            ' row invalid.
                            If CBool(dr("IsValid")) AndAlso ActivarFTP Then

                                Dim sourceFile As String = ""
                                Dim DestinationDir As String = ""
                                sourceFile = dr("CFDFileName")
                                ' The target folder is <XML folder>\FTP\<EmisorRFC>. Example:
                                ' C:\in\A1.xml with RFC R1 goes to C:\in\FTP\R1. The RFC is only
                                ' used when the combined path stays inside the FTP folder, so an
                                ' RFC such as ..\x leads to no copy.
                                Dim FtpDirectory As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(dr("CFDFileName")), "FTP")
                                DestinationDir = System.IO.Path.Combine(FtpDirectory, dr("EmisorRFC"))
                                If IsPathInsideDirectory(FtpDirectory, DestinationDir) Then
                                    CopyFileToDirectory(sourceFile, DestinationDir)

                                    ' FileName is only set when IsPDFRequired is on. Otherwise it
                                    ' is "", File.Exists returns False, and no PDF is copied.
                                    If System.IO.File.Exists(FileName) Then
                                        ' The whole path is upper-cased before the extension is
                                        ' swapped. Example: c:\in\a1.xml becomes C:\IN\A1.PDF, so
                                        ' the copy is named A1.PDF.
                                        sourceFile = sourceFile.ToUpper.Replace(".XML", ".PDF")
                                        CopyFileToDirectory(sourceFile, DestinationDir)

                                    End If
                                End If
                            End If

                            Application.DoEvents()
                            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()

                        Catch ex As Exception
                            dr("IsValid") = False
                            dr("ResultMessage") = ex.Message
                            dr("Imported") = 0
                            dr("IsResultSent") = DBNull.Value
                        End Try
                    End If

                    IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    i += 1
                End While

                'Validacion de razon social para una licencia especifica
                If Evrera.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0001" Then
                    ' Checks every row of the table, not only the visible ones. A row whose
                    ' ReceptorRFC equals the company RFC is rejected when the names differ after
                    ' commas and periods are removed. Example: "Foo, S.A." and "Foo SA" both
                    ' become "Foo SA" and pass.
                    Dim CLIENT As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

                    For Each result As DataRow In dtCFDIn.Rows
                        If result("ReceptorRFC") = CLIENT.Rfc Then

                            If result("ReceptorRazonSocial").ToString.Replace(",", "").Replace(".", "") <> CLIENT.RazonSocial.Replace(",", "").Replace(".", "") Then
                                If result.Table.Columns.Contains("BasicContent") Then
                                    result("BasicContent") = False
                                End If

                                result("IsValid") = False
                                result("ResultMessage") = "La Razon Social " + result("ReceptorRazonSocial") + " es diferente a " + CLIENT.RazonSocial
                                result("Imported") = 0
                            End If


                        End If
                    Next
                    XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                End If
                ' The wait form is closed inside this branch. The Validate button's Finally block
                ' also closes it if an exception left it open.
                SplashScreenManager1.CloseWaitForm()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the visible grid rows in order and imports each row the business layer accepts.
    ''' Zalrevik, internal validation, list and SAT steps follow for each row.
    ''' </summary>
    Private Sub Import()

        XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()

        If gGeneralConfig Is Nothing Then
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        End If

        ' The Zalrevik project is only looked up when IdZalrevikProject is greater than 0. Its
        ' server, user, password and database then form the connection string used for every
        ' Zalrevik call below.
        Dim licenseService As New CLS_LicenseServiceProxy
        licenseService.LicenseServiceActive()
        Dim projectData As CLS_ProjectInfo = Nothing

        If gGeneralConfig.IdZalrevikProject > 0 Then
            projectData = licenseService.GetProject(gGeneralConfig.IdZalrevikProject)
        End If

        Dim Interface2ZalrevikCore As New CLS_Interface2ZalrevikCore
        Dim strZalrevikConnectionString As String = String.Empty

        ' With no Zalrevik project configured, the connection string stays empty.
        With projectData
            If projectData IsNot Nothing Then
                strZalrevikConnectionString = SqlHelper.BuildSQLConnectionString(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
            End If
        End With

        Dim IsLast As Boolean = False
        Dim i As Integer = 1
        ' The grid view's data source is the DataView over the bound table, so dtRows.Table is
        ' dtCFDIn.
        Dim dtRows As DataView = XtraImportCFDGrid1.ValidateFilesGridView.DataSource
        ' Counts IsValid = True rows in the whole table for the caption. i only advances for rows
        ' the business layer accepts, so the caption reads, for example, "1 de 3" to "3 de 3" when
        ' 3 of 5 rows are valid.
        Dim NumValidos As Integer = dtRows.Table.Select("IsValid = True").Length

        SplashScreenManager1.ShowWaitForm()
        ' Supplier data is loaded once before the loop and used by the per-row import checks.
        ImportCFDBAL.LoadSupplierInfo()
        Dim importRESULT As Boolean
        While Not (IsLast)
            Dim dr As DataRow
            dr = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
            ' A group row has no data row, so it is skipped.
            If dr Is Nothing Then
                IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                Continue While
            End If
            SplashScreenManager1.SetWaitFormCaption((String.Format("Importando factura {0} de {1}", i, NumValidos)))
            SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

            Dim sFileName As String = dr("CFDFileName").ToString.Trim

            Dim sVersion As String = dr("Version").ToString.Trim
            Dim Msg As String
            Dim ImpError As Integer = 0
            Try
                ' The comprobante is parsed from the file path for its version. Only rows that
                ' IsValidForImport_MultiRFC accepts run the import block. The SAT and licence
                ' steps after it run for every row that gets that far.
                Dim comprobanteObj As Object = ImportCFDBAL.LoadComprobante(sFileName, sVersion)
                If ImportCFDBAL.IsValidForImport_MultiRFC(comprobanteObj, dr, ImpError) Then
                    With dr
                        ' A row whose file is gone from disk gets its stored XML text written back
                        ' as UTF-8 first, so the import can read a file. GetBytes adds no
                        ' byte-order mark.
                        If Not System.IO.File.Exists(sFileName) Then
                            Dim encodig = New UTF8Encoding()
                            CLS_FileAccess.WriteFile(sFileName, encodig.GetBytes(dr("CFDXMLString").ToString))
                        End If

                        ' The result is written to the row as Importado only when the import
                        ' returns True. A False result leaves the row's status as the business
                        ' layer set it.
                        importRESULT = ImportCFDBAL.ImportCFD_MultiRFC(sFileName, sVersion, dr)

                        If importRESULT Then
                            ImportCFDBAL.SetVerificationStatus(dr, Facturak.eImportStatusCFD.Importado, True, "Documento importado correctamente")

                            ' Sending to Zalrevik needs a project ID greater than 0 and automatic
                            ' sending switched on. Otherwise the import result alone is recorded.
                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IdZalrevikProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                Dim uuid As String = CType(dr("UUID"), String)
                                Dim InvoiceDate As Date = CType(dr("InvoiceDate"), Date)
                                Dim iCas As New Zalrevik.CLS_ImportationBAL(strZalrevikConnectionString)
                                Msg = String.Empty

                                Select Case m_CFDDirection
                                    Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                        Msg = iCas.Start(dr("CFDFileName").ToString.Trim)

                                    Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                        Msg = iCas.Start(dr("CFDFileName").ToString.Trim)

                                        ' An empty message from Start is taken as success. Only
                                        ' then is the received receipt flagged as being in
                                        ' Zalrevik.
                                        If String.IsNullOrEmpty(Msg) Then
                                            SetReceiptImportedToZalrevikByUUID(dr("UUID"))
                                        End If

                                    Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                        Msg = iCas.Start(dr("CFDFileName").ToString.Trim)
                                End Select

                                ' The Zalrevik message is appended after a space, so an empty
                                ' message still adds a trailing space to ResultMessage.
                                dr("ResultMessage") = dr("ResultMessage") & " " & Msg

                                ' The marker is searched in the upper-cased message, including the
                                ' text just appended from Zalrevik. The asterisks are literal
                                ' characters, not wildcards.
                                If dr("ResultMessage").ToString.Trim.ToUpper.Contains("*COMPROBANTE CANCELADO*") Then
                                    ' The UUID and date captured before the Zalrevik call identify
                                    ' the invoice to cancel locally.
                                    Dim tempFacturaCancelada As New CLS_Invoices()

                                    tempFacturaCancelada.CancelarFacturaImportada(uuid, InvoiceDate)

                                    ' The Zalrevik cancellation and the master-record update run
                                    ' only when CancelarFacturaImportada reports that the local
                                    ' invoice was cancelled.
                                    If tempFacturaCancelada.GetSeCancelo() Then

                                        Dim CancelZalrevikCore As New CLS_Interface2ZalrevikCore()
                                        Dim Interface2Zalrevik As New CLS_Interface2Zalrevik()
                                        Select Case m_CFDDirection
                                            Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                                                ' Each direction cancels under its own Zalrevik
                                                ' category: Clientes for issued invoices,
                                                ' Proveedores for received ones, and Recibos de
                                                ' Nómina for issued receipts.
                                                Interface2Zalrevik.StartCancelacion(uuid, strZalrevikConnectionString, SplashScreenManager1, "Clientes", 1)
                                            Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                                                Interface2Zalrevik.StartCancelacion(uuid, strZalrevikConnectionString, SplashScreenManager1, "Proveedores", 1)
                                            Case CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                                                Interface2Zalrevik.StartCancelacion(uuid, strZalrevikConnectionString, SplashScreenManager1, "Recibos de Nómina", 1)
                                        End Select

                                        'Cancelar factura
                                        Dim FacturaInvoices As New CLS_gMaestraBAL()

                                        Dim Factura As New Facturak.Entity.CLS_gMaestraInfo

                                        ' Looks up the Zalrevik master record by the row's UUID
                                        ' using the project connection string built above.
                                        Factura = FacturaInvoices.GetEntityObjectsByUUID(CType(dr("UUID"), String), strZalrevikConnectionString)

                                        ' Only an existing Zalrevik record (ID > 0) is marked
                                        ' cancelled and logged. A missing UUID changes nothing.
                                        If Not Factura Is Nothing AndAlso Factura.ID > 0 Then
                                            Factura.Cancelado = True
                                            Factura.Informacion = "Cancelado"
                                            FacturaInvoices.Save(Factura, Nothing, Nothing, strZalrevikConnectionString)
                                            ' The log entry names the file from Serie and Folio.
                                            ' Example: Serie A and Folio 15 give A15.xml.
                                            CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", Factura.Serie, Factura.Folio), "", 0, "Válido", Factura.Origen, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        'VALIDACION INTERNA
                        If gGeneralConfig.ValInterna IsNot Nothing AndAlso gGeneralConfig.ValInterna <> "0" AndAlso gGeneralConfig.ValInterna <> "-1" AndAlso gGeneralConfig.ValInterna <> "" Then

                            Dim ProcedimientoValInterna As New List(Of CLS_ProceduresDbInfo)
                            ProcedimientoValInterna = New CLS_ProceduresDbBAL().GetEntityLists("ValInterna")

                            Dim paramValues As New Hashtable
                            Dim params As New Hashtable

                            params.Add("@NUMDOC", dr("NUM_DOC"))
                            paramValues.Add("@VAL", 0)

                            SqlHelper.ExecuteStoredProcedure("usp_" + ProcedimientoValInterna(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, params, paramValues, Evrera.GLOBAL.CONFIG.SystemConnectionString, 0)
                            ' @VAL is read back from paramValues after the call. DBNull becomes
                            ' "0" before it is passed to ValInterna with the row's NUM_DOC.
                            ImportCFDBAL.ValInterna(If(IsDBNull(paramValues.Item("@VAL")), "0", paramValues.Item("@VAL")), CType(dr("NUM_DOC"), Long))
                        End If

                        'INVOICE LISTAS
                        Dim IdsList = ImportCFDBAL.ListasRFC(dr("EmisorRFC"))
                        If Not IdsList Is Nothing AndAlso IdsList.Count > 0 Then
                            Dim CadenaIdsList As String = ""
                            For Each IdValue As Integer In IdsList
                                CadenaIdsList += IIf(CadenaIdsList.Length = 0, "", ",") + IdValue.ToString
                            Next
                            Try
                                ImportCFDBAL.UpdInLista(CadenaIdsList, CType(dr("NUM_DOC"), Long))
                            Catch ex As Exception

                            End Try
                        End If

                        i += 1
                    End With
                End If

                ' Runs for every row that reached this point, whether or not it was imported. A
                ' failure here, including a DBNull NUM_DOC, is ignored.
                Try
                    Dim objInvoices As New CLS_Invoices
                    objInvoices.ValidarContraElSATSinMsj(CType(dr("NUM_DOC"), String))
                Catch ex As Exception

                End Try

                ' Only one licence serial sets the initial status, and failures there are ignored
                ' as well.
                If Evrera.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0002" Then
                    Try
                        Dim objInvoices As New CLS_ComprobanteBAL
                        objInvoices.SetEstatusIni(Convert.ToInt32(dr("NUM_DOC")))
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' This catch also receives exceptions from SetReceiptImportedToZalrevikByUUID and
                ' the Zalrevik steps. A row already marked imported is then overwritten with a
                ' failure status.
                ImportCFDBAL.SetVerificationStatus(dr, Facturak.eImportStatusCFD.Importado, False, String.Format("Importación: {0}", ex.Message))
            Finally

                ' The next row is selected whether or not this row failed. DoEvents lets the grid
                ' and wait form repaint between rows.
                IsLast = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                Application.DoEvents()
                RefreshdtCFDIn(dtRows.Table, sFileName)

            End Try
        End While
        ' Only the success path closes the wait form here. The Import button's Finally block
        ' closes it after an exception.
        SplashScreenManager1.CloseWaitForm()
    End Sub

    ''' <summary>
    ''' Looks the UUID up in the "eFact_ReceivedCFD" table and sets IsInZalrevik on the record
    ''' found. An unknown UUID changes nothing. Any error is rethrown as a plain Exception with only
    ''' its message, prefixed with this method's name, and Import's row handler catches it.
    ''' </summary>
    Private Sub SetReceiptImportedToZalrevikByUUID(ByVal uuid As String)
        Try
            Dim cfdBAL As New CLS_ComprobanteBAL
            Dim cfd As CLS_ComprobanteInfo = cfdBAL.GetComprobante(uuid, "eFact_ReceivedCFD")

            If Not cfd Is Nothing Then
                cfd.IsInZalrevik = True
                cfdBAL.Save(cfd, "eFact_ReceivedCFD")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SetReceiptImportedToZalrevikByUUID: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Selects the dtCFDIn rows whose Filename column equals the given text, with single quotes
    ''' doubled for filter syntax. Example: O'Hara.xml becomes 'O''Hara.xml'. A Nothing source table
    ''' does nothing.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        If Not dtCFDInRows Is Nothing Then
            RefreshdtCFDIn(dtCFDInRows, dtCFDIn.Select(String.Format("Filename = '{0}'", Replace(FileName, "'", "''"))))
        End If
    End Sub

    ''' <summary>
    ''' Copies 24 result columns from the first row of the source into each given row. num_doc,
    ''' CreationDate, CFDFileName, FileName and CFDXMLString are not copied, so each row keeps its
    ''' identity and file. A source with no rows throws on Rows(0).
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal Rows() As DataRow)
        If Not dtCFDInRows Is Nothing Then
            For Each dr As DataRow In Rows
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
        Dim DialogResult As String = Nothing
        If Not AutoProcess Then

        End If

        Return DialogResult
    End Function

    ''' <summary>
    ''' Adds every *.xml file directly in the folder, not in subfolders. Files whose path is already
    ''' in CfdFileName are skipped. A null, empty or missing folder throws the Spanish error
    ''' message, and errors are rethrown with this method's name in front. Finally always closes the
    ''' wait form if it is showing.
    ''' </summary>
    Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                ' With a three-letter extension in the pattern, GetFiles also matches longer
                ' extensions that start with .xml.
                Dim InputFiles() As String = Directory.GetFiles(InputDirectory, "*.xml")
                If InputFiles IsNot Nothing AndAlso InputFiles.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    Dim FileIndex As Integer = 1
                    For Each InputFileName As String In InputFiles
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", FileIndex, InputFiles.Length))
                        SplashScreenManager1.SetWaitFormDescription(InputFileName & "...")
                        ' Single quotes in the path are doubled so the Select filter parses.
                        ' Example: C:\in\O'Hara.xml is matched as 'C:\in\O''Hara.xml'.
                        Dim RowFilter As String = String.Format("{0}='{1}'", "CfdFileName", Replace(InputFileName, "'", "''"))
                        Dim ExistingRows() As DataRow = dtCFDIn.Select(RowFilter)
                        If ExistingRows IsNot Nothing AndAlso ExistingRows.Length = 0 Then
                            Dim FileInfo As FileInfo = New FileInfo(InputFileName)
                            If FileInfo.Exists Then
                                Dim dr As DataRow = dtCFDIn.NewRow
                                dr("CfdFileName") = InputFileName
                                If dtCFDIn.Columns.Contains("FileName") Then
                                    dr("FileName") = FileInfo.Name
                                End If
                                dr("CFDXMLString") = Minetra.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileInfo.FullName, Nothing)
                                dtCFDIn.Rows.Add(dr)
                            End If
                        End If
                        FileIndex += 1
                    Next
                End If
            Else
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        Finally
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

    Private Shared Function IsPathInsideDirectory(ByVal BaseDirectory As String, ByVal TargetPath As String) As Boolean
        ' Both paths are made absolute, stripped of trailing separators and given exactly one,
        ' then compared by prefix ignoring case. Example: base C:\in\FTP and target C:\in\FTP\R1
        ' give True. Target C:\in\FTPX gives False because the added separator prevents a
        ' sibling-prefix match. A target equal to the base also gives True.
        Dim FullBase As String = Path.GetFullPath(BaseDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim FullTarget As String = Path.GetFullPath(TargetPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Return FullTarget.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Needs a non-empty target folder and an existing source file, and creates the folder if
    ''' needed. A copy onto itself (same path ignoring case) is skipped. An existing target file is
    ''' deleted and then replaced. Errors are rethrown with this method's name in front.
    ''' </summary>
    Public Sub CopyFileToDirectory(ByVal FileName As String, ByVal TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) And File.Exists(FileName) Then
                Dim SourceFileInfo As FileInfo = New FileInfo(FileName)
                If Not Directory.Exists(TargetDirectory) Then
                    Directory.CreateDirectory(TargetDirectory)
                End If
                Dim TargetFileName As String = Path.Combine(TargetDirectory, SourceFileInfo.Name)
                If String.Compare(FileName, TargetFileName, True) <> 0 Then
                    If File.Exists(TargetFileName) Then
                        File.Delete(TargetFileName)
                    End If
                    File.Copy(FileName, TargetFileName)
                End If
            End If
        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_ImportCFDBAL.CopyFileToDirectory: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Sub

#End Region


End Class
