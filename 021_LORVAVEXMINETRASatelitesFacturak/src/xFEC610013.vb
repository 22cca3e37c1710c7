' A form that gathers CFD invoice XML files into one working DataTable, validates and imports
' them, emails the results, and saves the import session. InitData builds a CLS_ImportCFDBAL for
' the chosen direction and status. That object's ImportCFDXMLTable becomes dtCFDIn and is also the
' grid's data source, so every row added from a file or folder lands in the business layer's
' table. Each toolbar handler runs only while bEnableEvents is True, clears it on entry and
' restores it in Finally, so a click fired from inside another handler is ignored unless the flag
' is reset first. AutoProcess hides most information and question boxes. Together with the
' AutoStart setting it runs the whole start chain from Load. Closing the form while unsaved rows
' remain triggers the save button.
Option Strict Off
Option Explicit On

Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacturakService
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.SqlClient
Imports DevExpress.Data

Public Class xFEC610013

#Region " Declaraciones "
    ''' <summary>
    ''' Grid selection object handed to DeleteInvalidSelection and cleared after every delete
    ''' attempt, whether or not anything was removed.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Rebuilt on every InitData call, so switching status or filtering drops the previous working
    ''' table. Validation, import, saving and the administrator report all go through this instance
    ''' and its ImportCFDXMLTable.
    ''' </summary>
    Dim ImportCFDBAL As CLS_ImportCFDBAL
    ''' <summary>
    ''' Created once in Load and used only to send results to suppliers; the delete handler builds
    ''' its own separate instance.
    ''' </summary>
    Dim ImportCFD As CLS_ImportCFD
    ''' <summary>
    ''' Same object as ImportCFDBAL.ImportCFDXMLTable, set in InitData. Rows added through this
    ''' reference are therefore seen by the business layer and shown in the grid.
    ''' </summary>
    Dim dtCFDIn As DataTable
    ''' <summary>
    ''' Set after a successful save and reset by EnableValidationButtons when the grid becomes
    ''' empty; FormClosing reads it to decide whether an automatic save is needed.
    ''' </summary>
    Dim SessionHasBeenSaved As Boolean
    ''' <summary>
    ''' Read by InitData both as the combo's SelectedIndex (through CInt) and as the constructor
    ''' argument for the business layer. It should be set before Load runs, and its numeric value
    ''' must match its position in the enum's name list.
    ''' </summary>
    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection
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
    ''' <summary>
    ''' When True, confirmation and result boxes are skipped; the Catch blocks of the toolbar
    ''' handlers still show their error boxes.
    ''' </summary>
    Private m_AutoProcess As Boolean = False
    Public Property AutoProcess() As Boolean
        Get
            Return m_AutoProcess
        End Get
        Set(ByVal value As Boolean)
            m_AutoProcess = value
        End Set
    End Property
#End Region

#Region " Formas "
    ''' <summary>
    ''' Does anything only when the session is unsaved and the grid shows rows. If there are pending
    ''' changes and the user answers No, closing is cancelled; otherwise the session is saved and
    ''' the form closes.
    ''' </summary>
    Private Sub xFEC610013_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' GetChanges returns Nothing when no row was added, edited or deleted since the last
        ' AcceptChanges, which leads to the Else branch below.
        Dim dtChanges As DataTable
        'Si no se ha guardado la sesion
        If Not SessionHasBeenSaved AndAlso XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
            'Obtener cambios en la tabla de trabajo
            dtChanges = CType(XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource, DataTable).GetChanges
            'Si hay cambios
            If Not dtChanges Is Nothing AndAlso dtChanges.Rows.Count > 0 Then
                'Preguntar si desea guardar
                If Not m_AutoProcess AndAlso MessageBox.Show(String.Format("La sesión actual no ha sido guardada. Las sesiones se guardan presionando el boton {0}. ¿Desea guardar la sesion y salir?", SaveAndFinishBarLargeButtonItem.Caption), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    ' Keeps the form open, so the user can still save manually before leaving.
                    e.Cancel = True
                    Exit Sub
                End If
                ' PerformClick raises the save handler synchronously, but that handler only runs
                ' if bEnableEvents is True at this moment.
                SaveAndFinishBarLargeButtonItem.PerformClick()
            Else
                ' Without pending changes the session is still saved, so rows shown in the grid
                ' get persisted on close.
                SaveAndFinishBarLargeButtonItem.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Initialisation runs once, guarded by bStart. It loads the interface configuration, fills the
    ''' status combo, builds the working table, and in automatic mode may start processing
    ''' immediately.
    ''' </summary>
    Private Sub xFEC610013_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Revisa si es la primera carga de la forma y marca bStart como False si es el caso para no volver a ejecutar el código
        If bStart Then
            bStart = False
            'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                ' Show and DoEvents paint the form before the slower configuration and file
                ' loading starts.
                Try : FormNameBarStaticItem.Caption = Name : Show() : Application.DoEvents()
                    ' This global supplies AutoStart, CloseWhenFinish and EmailForResults to the
                    ' methods below; a Nothing result is handled only in automatic mode.
                    MOD_General.gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration
                    ImportCFD = New CLS_ImportCFD
                    ' Names are added in declaration order, so a combo index maps back to
                    ' eImportStatusCFD through CType in InitData and Validate only when the enum
                    ' values run 0, 1, 2 and so on.
                    Dim Statuses As String() = [Enum].GetNames(GetType(eImportStatusCFD))
                    If Not Statuses Is Nothing AndAlso Statuses.Length > 0 Then
                        For Each Status As String In Statuses
                            ComboBoxEditStatus.Properties.Items.Add(Status)
                        Next
                    End If
                    ComboBoxEditStatus.SelectedIndex = 0
                    ' InitData resets bEnableEvents to True in its own Finally. This is why the
                    ' StartProcess click below passes its guard even though this handler cleared
                    ' the flag.
                    InitData(ComboBoxEditStatus.SelectedIndex)
                    'Si es proceso automático
                    If m_AutoProcess Then
                        'Accederá a InterfaseBetaConfig para saber si inicia el proceso de forma automática
                        If gInterfaseBetaConfig IsNot Nothing Then
                            If gInterfaseBetaConfig.AutoStart Then
                                ' Runs the full validate, import, notify and save chain
                                ' synchronously while the form is still loading.
                                StartProcessBarLargeButtonItem.PerformClick()
                            End If
                        Else
                            ' In automatic mode a missing interface configuration stops the run:
                            ' the user is told and the form closes.
                            MessageBox.Show("No se ha configurado [Interfaz Recepcion].", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Close()
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610012.Load: {0}", ex.Message))
                Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub


#End Region

    'BARBUTTONITEM
    Private Sub FileBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileBarLargeButtonItem.ItemClick
        ' Adds each chosen XML file as a new row holding its full path, its short name when that
        ' column exists, and its text. Unlike LoadFilesFromDirectory, it does not check whether
        ' the path is already in the table.
        Dim strArchivos() As String
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Cargando archivo a validar...")
                strArchivos = WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog(
                "Selecciona un archivo XML", "Comprobantes Fiscales Digitales (*.xml)|*.xml", "xml", True)
                Dim FileInfo As FileInfo
                Dim NewRow As DataRow
                ' A null or empty entry and a path that no longer exists are both skipped
                ' silently; any exception, including one from the dialog result, ends up in the
                ' message box below.
                For Each strArchivo As String In strArchivos
                    If Not String.IsNullOrEmpty(strArchivo) Then
                        FileInfo = New FileInfo(strArchivo)
                        If FileInfo.Exists Then
                            NewRow = dtCFDIn.NewRow
                            NewRow("CFDFileName") = strArchivo
                            ' The FileName column is optional here, while Validate and
                            ' RefreshdtCFDIn read and match on it unconditionally.
                            If dtCFDIn.Columns.Contains("FileName") Then
                                NewRow("FileName") = FileInfo.Name
                            End If
                            NewRow("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(strArchivo, Nothing)
                            dtCFDIn.Rows.Add(NewRow)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format("SelectFileBarButtonItem_ItemClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads every XML file from a user-chosen folder into the working table; an empty selection
    ''' loads nothing.
    ''' </summary>
    Private Sub DirectoryBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarLargeButtonItem.ItemClick
        Dim sCarpeta As String
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                sCarpeta = CLS_Directory.SelectPath()
                SetProgramMessage("Cargando los archivos del directorio especificado...")
                If Not String.IsNullOrEmpty(sCarpeta) Then
                    ' Goes to the form's own LoadFilesFromDirectory, which skips paths already
                    ' present and rethrows errors with a prefix that the handler below displays.
                    Call LoadFilesFromDirectory(sCarpeta)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("DirectoryBarButtonItem_ItemClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole chain only when the business layer's table has rows. The optional close at
    ''' the end happens whether or not anything was processed.
    ''' </summary>
    Private Sub StartProcessBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartProcessBarLargeButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                ' The whole chain runs only when the table has rows: validate, import, notify
                ' suppliers (received invoices only), notify the administrator, then save.
                If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing AndAlso ImportCFDBAL.ImportCFDXMLTable.Rows.Count > 0 Then
                    'Valida el proceso
                    SetProgramMessage("Validando los requerimientos del SAT...")
                    ' Validation results do not gate the next step; ImportCFDs receives the whole
                    ' table and its own rules decide what gets imported.
                    Call Validate()
                    'Importa los elementos
                    SetProgramMessage("Intentando la importación de facturas...")
                    ImportCFDBAL.ImportCFDs()
                    'Envia los resultados
                    SetProgramMessage("Enviando resultados a los proveedores...")
                    ' Called with False, so no count box is shown; the method can still ask a
                    ' question when nothing was imported and AutoProcess is False.
                    If CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then Call SendResponseToSuppliers(False)
                    SetProgramMessage("Enviando resultados al Administrador...")
                    Call SendReportToAdministrator(False)
                    ' The save handler checks bEnableEvents, so the flag is lifted just long
                    ' enough for PerformClick to run it.
                    bEnableEvents = True
                    'Guarda el estado actual
                    SaveAndFinishBarLargeButtonItem.PerformClick()
                    ' Cleared again so this handler's Finally stays the single place that restores
                    ' the flag.
                    bEnableEvents = False
                End If
                'Si debe cerrarse al terminar el proceso
                If gInterfaseBetaConfig IsNot Nothing AndAlso gInterfaseBetaConfig.CloseWhenFinish Then
                    ' When reached from Load in automatic mode, the form closes right after its
                    ' first processing run.
                    Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("StartProcessBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Validates the loaded files, centring and showing the progress control bound to the business
    ''' layer's ProgressTable while the work runs.
    ''' </summary>
    Private Sub ValidateBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' With no rows, the user is only told to load files first; in automatic mode
                ' nothing is shown.
                If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 Then
                    RelocateProgressControl()
                    XtraProgressControl1.Visible = True
                    SetProgramMessage("Validando facturas...")
                    Call Validate()
                    ' Refreshes button states, since validation sets IsValid, which decides
                    ' whether Import is enabled.
                    Call EnableValidationButtons()
                    If Not m_AutoProcess Then
                        MessageBox.Show("Proceso de validación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("Primero debe especificar los archivos a validar.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                XtraProgressControl1.Visible = False
                SetProgramMessage("")
                bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Imports through the business layer and reports how many invoices it accepted, using the
    ''' count ImportCFDs returns.
    ''' </summary>
    Private Sub ImportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarLargeButtonItem.ItemClick
        Dim Return_Importar As Integer
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Importando documentos...")
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Importando facturas...")
                SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                Return_Importar = ImportCFDBAL.ImportCFDs()
                Call EnableValidationButtons()
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                ' A result of 0 or less is reported as nothing imported; for example, a return of
                ' 3 gives the box "3 facturas importadas correctamente."
                If Return_Importar > 0 Then
                    If Not m_AutoProcess Then
                        MessageBox.Show(String.Format("{0} facturas importadas correctamente.", Return_Importar), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If Not m_AutoProcess Then
                        MessageBox.Show("No fue posible importar ninguna factura.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' The wait form is closed only if it is still up, because an exception may occur
                ' before or after it opens.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                SetProgramMessage("")
                bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The manual send passes True so the number of emails sent is reported to the user.
    ''' </summary>
    Private Sub SendResponseBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendResponseBarLargeButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                Call SendResponseToSuppliers(True)
            Catch ex As Exception
                MessageBox.Show(String.Format("SendResponseBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Persists the session through the business layer; both StartProcess and FormClosing reach
    ''' this handler by PerformClick.
    ''' </summary>
    Private Sub SaveAndFinishBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveAndFinishBarLargeButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Guardando y terminando esta sesion...")
                'Guarda los resultados
                ImportCFDBAL.SaveAndFinishSesion()
                ' Stays False if the save throws, so a later close attempts the save again.
                SessionHasBeenSaved = True
                'Muestra mensaje de exito
                If Not m_AutoProcess Then
                    MessageBox.Show("Sesion de importación guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("SaveAndFinishBarLargeButtonItem_ItemClick: {0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected rows, but only when rows exist and the status combo currently shows
    ''' Pendientes.
    ''' </summary>
    Private Sub EliminarBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarLargeButtonItem.ItemClick
        Dim LocalImportCFD As CLS_ImportCFD
        Dim Return_Delete As Integer
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando registros...")
                ' EditValue is compared against the enum name as text, matching how the combo was
                ' filled in Load.
                If Not dtCFDIn Is Nothing AndAlso dtCFDIn.Rows.Count > 0 AndAlso ComboBoxEditStatus.EditValue = eImportStatusCFD.Pendientes.ToString() Then
                    LocalImportCFD = New CLS_ImportCFD
                    Return_Delete = LocalImportCFD.DeleteInvalidSelection(Me.ImportCFDBAL.ImportCFDXMLTable, TempGridCheckMarksSelection, XtraProgressControl1)
                    ' A zero return leads to a hint that the session should be saved before
                    ' imported XML can be deleted.
                    If Return_Delete > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show("XML eliminados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("Es recomendable guardar sesión primero para poder eliminar los XML importados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(String.Format("EliminarBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                ' The selection is cleared in this Finally even when the guard skipped the delete,
                ' so checked rows never carry over to the next attempt.
                bEnableEvents = True : Cursor = Cursors.Default
                'Limpia el DICT de selección
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Opens the grid's own print preview, which prints the rows as currently filtered and
    ''' displayed.
    ''' </summary>
    Private Sub ReportBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportBarLargeButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                XtraImportCFDGrid1.ValidatedFilesGridControl.ShowPrintPreview()
            Catch ex As Exception
                MessageBox.Show(String.Format("ReportBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Validate passes this text to the web service as the processed path; InitData overwrites it
    ''' from the general configuration, so a folder chosen here lasts only until the next filter.
    ''' </summary>
    Private Sub ProcessedPathButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProcessedPathButtonEdit.ButtonClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False : Cursor = Cursors.WaitCursor
            Try
                ProcessedPathButtonEdit.Text = CLS_Directory.SelectPath()
            Catch ex As Exception
                MessageBox.Show(String.Format("ProcessedPathButtonEdit_ButtonClick: {0}", ex.Message))
            Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if attached with AddHandler.
    ''' </summary>
    Private Sub ValidateFilesGridView_DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs)
        EnableValidationButtons()
    End Sub

    ''' <summary>
    ''' Re-centres the progress control once the user finishes resizing the form.
    ''' </summary>
    Private Sub xFEC610013_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        RelocateProgressControl()
    End Sub
    ''' <summary>
    ''' Rebuilds the working table for the chosen status. Deletion is disabled for the first status
    ''' in the enum and enabled for all others, and the delete handler additionally requires
    ''' Pendientes.
    ''' </summary>
    Private Sub SimpleButtonFiltrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButtonFiltrar.Click
        InitData(ComboBoxEditStatus.SelectedIndex)
        If ComboBoxEditStatus.SelectedIndex = 0 Then
            EliminarBarLargeButtonItem.Enabled = False
        Else
            EliminarBarLargeButtonItem.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this one does not set the wait cursor, but it still resets the
    ''' cursor and the flag in Finally.
    ''' </summary>
    Private Sub PrintValidationBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintValidationBarButtonItem.ItemClick
        'Revisa si es posible ejecutar la iteracion del evento (Estado de los objetos)
        If bEnableEvents Then
            bEnableEvents = False
            Try
                XtraImportCFDGrid1.PrintRowValidation()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("") : Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    'FUNCTIONS
    Private Sub EnableValidationButtons()
        ' The first pass enables all five buttons according to whether the grid shows any data
        ' rows; Import and SendResponse are then refined from the table's contents below.
        ValidateBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ImportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SendResponseBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        ReportBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        SaveAndFinishBarLargeButtonItem.Enabled = (XtraImportCFDGrid1.ValidateFilesGridView.DataRowCount > 0)
        If Not ImportCFDBAL Is Nothing AndAlso Not ImportCFDBAL.ImportCFDXMLTable Is Nothing Then
            Dim RowsValid() As DataRow
            ' Matches only rows whose IsValid holds a value; rows never validated have DBNull and
            ' fall outside both comparisons. For example, three unvalidated rows leave Import
            ' disabled, and one row validated as False enables it.
            RowsValid = ImportCFDBAL.ImportCFDXMLTable.Select("IsValid = 0 or IsValid = 1", "", DataViewRowState.CurrentRows)
            ImportBarLargeButtonItem.Enabled = (Not RowsValid Is Nothing AndAlso RowsValid.Length > 0)
            Dim RowsImported() As DataRow
            ' Same logic for Imported: a row counts once an import attempt has written 1 or 0 into
            ' it.
            RowsImported = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 0 or Imported = 1", "", DataViewRowState.CurrentRows)
            'El boton de Envio de respuesta solo sirve para proveedores y solo cuando hay archivos importados
            SendResponseBarLargeButtonItem.Enabled = (CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas AndAlso Not RowsImported Is Nothing AndAlso RowsImported.Length > 0)
        End If
        ' An empty grid clears the saved flag, so a new batch of rows will again be saved on
        ' close.
        If XtraImportCFDGrid1.ValidateFilesGridView.RowCount = 0 Then
            SessionHasBeenSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Emails the import outcome to suppliers using the whole working table. InteractiveMode only
    ''' decides whether a count box is shown afterwards.
    ''' </summary>
    Private Sub SendResponseToSuppliers(ByVal InteractiveMode As Boolean)
        Dim Return_SendResults As Integer
        Dim HasResults As Boolean
        Dim RowsToSend() As DataRow
        Try
            SetProgramMessage("Enviando respuesta a proveedores...")
            ' Rows with Imported 1 or 0 are those an import attempt has marked as imported or
            ' rejected.
            RowsToSend = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows) 'Se marca como importado o como rechazado
            HasResults = False
            ' With no such rows, sending goes ahead only if the user confirms; in automatic mode
            ' nothing is sent.
            If Not RowsToSend Is Nothing AndAlso RowsToSend.Length > 0 Then
                HasResults = True
            Else
                'Si no hay documentos, le pregunta al Usuario si desea continuar con el envio de resultados o no en caso de que la ejecucion se haya realizado de forma interactiva
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    HasResults = True
                End If
            End If
            ' AndAlso binds tighter than OrElse, so this reads as "rows exist OrElse HasResults",
            ' which in practice equals HasResults.
            If Not RowsToSend Is Nothing AndAlso RowsToSend.Length > 0 OrElse HasResults Then
                ' The whole table is passed, not just RowsToSend, so which rows get mailed is
                ' decided by SendResultsToSuppliers.
                Return_SendResults = ImportCFD.SendResultsToSuppliers(ImportCFDBAL.ImportCFDXMLTable)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If Return_SendResults > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", Return_SendResults), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If Not m_AutoProcess Then
                            MessageBox.Show("No se pudo enviar ningun correo, verifique los mensajes de resultado de envío.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' In automatic mode a failure here is swallowed without any message or log entry.
            If Not m_AutoProcess Then
                MessageBox.Show(String.Format("SendResponseToSuppliers: {0}", ex.Message))
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sends the session report to the administrator address from the interface configuration. It
    ''' uses the same row test and confirmation as the supplier send, but logs failures to the event
    ''' log in automatic mode.
    ''' </summary>
    Private Sub SendReportToAdministrator(ByVal InteractiveMode As Boolean)
        Dim Return_SendResults As Integer
        Dim HasResults As Boolean
        Dim RowsToSend() As DataRow
        Try
            SetProgramMessage("Enviando respuesta a Administrador...")
            RowsToSend = ImportCFDBAL.ImportCFDXMLTable.Select("Imported = 1 or Imported = 0", "", DataViewRowState.CurrentRows) 'Se marca como importado o como rechazado
            HasResults = False
            If Not RowsToSend Is Nothing AndAlso RowsToSend.Length > 0 Then
                HasResults = True
            Else
                'Si no hay documentos, le pregunta al Usuario si desea continuar con el envio de resultados o no en caso de que la ejecucion se haya realizado de forma interactiva
                If Not m_AutoProcess AndAlso MessageBox.Show("No pudo importarse ningun documento en esta sesion. ¿Desea enviar la información de resultados a los proveedores?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    HasResults = True
                End If
            End If
            ' Evaluated as "rows exist OrElse HasResults", just like the supplier send.
            If Not RowsToSend Is Nothing AndAlso RowsToSend.Length > 0 OrElse HasResults Then
                ' If gInterfaseBetaConfig is Nothing, reading EmailForResults throws and the Catch
                ' below handles it.
                Return_SendResults = ImportCFDBAL.SendResultsToAdmin(gInterfaseBetaConfig.EmailForResults, False)
                XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                If InteractiveMode Then
                    If Return_SendResults > 0 Then
                        If Not m_AutoProcess Then
                            MessageBox.Show(String.Format("{0} correos fueron enviados satisfactoriamente.", Return_SendResults), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
                ' Unattended runs have no user to see a message box, so the error is written to
                ' the Windows Application event log under the source "Minetra".
                CLS_EventLog.WriteToEventLog(String.Format("[Valida.NET: {0}]", ex.Message), "Minetra", EventLogEntryType.Error, "Application")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the progress control's top-left corner 30 pixels up and left of the form's centre.
    ''' For an 800 by 600 form, it lands at (370, 270).
    ''' </summary>
    Public Sub RelocateProgressControl()
        Dim pointProgress As Point
        Dim xpos As Double
        Dim ypos As Double
        'Centra la barra de progreso
        If Width > 60 AndAlso Height > 60 Then
            ' For a width of 801 this gives 370.5; under Option Strict Off, New Point converts it
            ' with banker's rounding, to 370.
            xpos = Width / 2 - 30
            ypos = Height / 2 - 30
            pointProgress = New Point(xpos, ypos)
            XtraProgressControl1.Location = pointProgress
        End If
    End Sub
    ''' <summary>
    ''' Resets the working state for the status index Id. It refills the direction combo, builds a
    ''' new business layer and table, auto-loads the configured input folder, and rebinds the
    ''' progress control.
    ''' </summary>
    Public Sub InitData(ByVal Id As Integer)
        Dim DirectionsArr As String()
        Try
            EnableValidationButtons()
            DirectionsArr = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ' Clearing first keeps repeated calls from the filter button from duplicating the
            ' direction names.
            ImportDirectionComboBoxEdit.Properties.Items.Clear()
            For Each Direction In DirectionsArr
                ImportDirectionComboBoxEdit.Properties.Items.Add(Direction)
            Next
            ' Selecting by CInt(CFDDirection) relies on the enum values matching their positions
            ' in the GetNames list.
            ImportDirectionComboBoxEdit.SelectedIndex = CInt(CFDDirection)
            SetProgramMessage("Se carga la configuración general...")
            ' The general configuration is loaded lazily and cached in a global shared with
            ' Validate.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If
            ProcessedPathButtonEdit.Text = gGeneralConfig.ImportedDirectory
            SetProgramMessage("Cargando variables globales...")
            ' The processed path passed here comes from the general configuration just written
            ' into the edit box, not from any earlier user choice.
            ImportCFDBAL = New CLS_ImportCFDBAL(CFDDirection, ProcessedPathButtonEdit.Text, CType(Id, eImportStatusCFD))
            dtCFDIn = ImportCFDBAL.ImportCFDXMLTable
            ' Binding the grid to the very table the business layer holds means import and
            ' validation results show up after RefreshDataSource, without re-binding.
            XtraImportCFDGrid1.ValidatedFilesGridControl.DataSource = dtCFDIn
            ' Uses the business layer's own loader, not this form's LoadFilesFromDirectory, and is
            ' skipped quietly when the folder is missing.
            If Directory.Exists(gGeneralConfig.ImportInputDirectory) Then
                Call ImportCFDBAL.LoadFilesFromDirectory(gGeneralConfig.ImportInputDirectory)
            End If
            ' Old bindings point at the previous business layer's ProgressTable; WinForms also
            ' refuses a second binding on the same property, so they are removed first.
            XtraProgressControl1.DataBindings.Clear()
            XtraProgressControl1.DataBindings.Add("MaxValue", ImportCFDBAL.ProgressTable, "Maximum")
            XtraProgressControl1.DataBindings.Add("MinValue", ImportCFDBAL.ProgressTable, "Minimum")
            XtraProgressControl1.DataBindings.Add("Value", ImportCFDBAL.ProgressTable, "Value")
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC610012.InitData: {0}", ex.Message))
        Finally : SetProgramMessage("") : bEnableEvents = True : Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Validates against SAT requirements in one of two ways, chosen by the general configuration:
    ''' locally through the business layer, or one grid row at a time through the Facturak web
    ''' service.
    ''' </summary>
    Public Sub Validate()
        If gGeneralConfig Is Nothing Then
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
        End If
        ' The local path validates the whole table in a single call and shows no per-row progress.
        If Not gGeneralConfig.ValidateXMLforWebService Then
            Call ImportCFDBAL.ValidateSATRequirements()
        Else
            If XtraImportCFDGrid1.ValidateFilesGridView.RowCount > 0 Then
                Dim NewRow As DataRow
                Dim NewTable As DataTable
                Dim dtCFDInRows As DataTable
                Dim FacturakServiceProxy As New CLS_FacturakServiceProxy
                ' The proxy is told which service endpoint is active before any call is made.
                FacturakServiceProxy.ActiveService = FacturakServiceProxy.FacturakServiceActive()
                ' Rows are walked by moving grid focus, so they are processed in the grid's
                ' visible, sorted and filtered order rather than table order.
                XtraImportCFDGrid1.ValidateFilesGridView.MoveFirst()
                SplashScreenManager1.ShowWaitForm()
                Try
                ' i only numbers the wait-form caption; with 5 rows the third pass shows
                ' "Validando factura 3 de 5".
                Dim blnLastRow As Boolean = False, i As Integer = 1
                While blnLastRow = False
                    Dim SelectedRow As DataRow
                    SelectedRow = XtraImportCFDGrid1.ValidateFilesGridView.GetFocusedDataRow
                    ' Group rows and rows from any other table yield Nothing or a foreign table
                    ' and are skipped, though they still advance the counter.
                    If Not SelectedRow Is Nothing AndAlso Not SelectedRow.Table Is Nothing AndAlso SelectedRow.Table Is dtCFDIn Then
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Validando factura {0} de {1}", i, XtraImportCFDGrid1.ValidateFilesGridView.RowCount))
                        SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")
                        ' Clone copies the schema without rows, so each web-service call receives
                        ' a one-row table with the same columns.
                        NewTable = dtCFDIn.Clone
                        NewRow = NewTable.NewRow
                        NewRow("num_doc") = SelectedRow("num_doc") 'Transfer , Put original num_doc
                        NewRow("CreationDate") = SelectedRow("CreationDate")
                        NewRow("CFDFileName") = SelectedRow("CFDFileName")
                        NewRow("FileName") = SelectedRow("FileName")
                        NewRow("CFDStruct") = SelectedRow("CFDStruct")
                        NewRow("OriginalString") = SelectedRow("OriginalString")
                        NewRow("Certificate") = SelectedRow("Certificate")
                        NewRow("Folios") = SelectedRow("Folios")
                        NewRow("DigitalSeal") = SelectedRow("DigitalSeal")
                        NewRow("BasicContent") = SelectedRow("BasicContent")
                        NewRow("IsValid") = SelectedRow("IsValid")
                        NewRow("ResultMessage") = SelectedRow("ResultMessage")
                        NewRow("Version") = SelectedRow("Version")
                        NewRow("Imported") = SelectedRow("Imported")
                        NewRow("InvoiceDate") = SelectedRow("InvoiceDate")
                        NewRow("EmisorRFC") = SelectedRow("EmisorRFC")
                        NewRow("EmisorRazonSocial") = SelectedRow("EmisorRazonSocial")
                        NewRow("EmisorEmail") = SelectedRow("EmisorEmail")
                        NewRow("ReceptorRFC") = SelectedRow("ReceptorRFC")
                        NewRow("ReceptorRazonSocial") = SelectedRow("ReceptorRazonSocial")
                        NewRow("Serie") = SelectedRow("Serie")
                        NewRow("Folio") = SelectedRow("Folio")
                        NewRow("UUID") = SelectedRow("UUID")
                        NewRow("TotalAmount") = SelectedRow("TotalAmount")
                        NewRow("Currency") = SelectedRow("Currency")
                        NewRow("IsResultSent") = SelectedRow("IsResultSent")
                        NewRow("IsActive") = SelectedRow("IsActive")
                        NewRow("CFDDirection") = SelectedRow("CFDDirection")
                        NewRow("CFDXMLString") = SelectedRow("CFDXMLString")
                        ' The copied columns must all exist in dtCFDIn, or the indexer throws and
                        ' the error goes to the outer handler.
                        NewTable.Rows.Add(NewRow)
                        Try
                            ' Direction and status come from the combo indexes rather than the
                            ' CFDDirection and CFDImportStatus properties, cast to the service's
                            ' enums.
                            dtCFDInRows = FacturakServiceProxy.ValidateSATRequirementsWebService(CType(ImportDirectionComboBoxEdit.SelectedIndex, CLS_ComprobanteInfo.eCFDDirection), ProcessedPathButtonEdit.Text, CType(ComboBoxEditStatus.SelectedIndex, FacturakService.eImportStatusCFD), NewTable)
                            ' Results are written back by file name, so every row sharing that
                            ' name gets the same values.
                            Call RefreshdtCFDIn(dtCFDInRows, NewRow("FileName"))
                            Application.DoEvents()
                            XtraImportCFDGrid1.ValidatedFilesGridControl.RefreshDataSource()
                        Catch ex As Exception
                            ' A failed call marks only this row as invalid and stores the error
                            ' text, and the loop moves on to the next row.
                            SelectedRow("IsValid") = False
                            SelectedRow("ResultMessage") = ex.Message
                        End Try
                    End If
                    ' The last-row test runs before MoveNext, so the final visible row is
                    ' validated once and the loop then ends.
                    blnLastRow = XtraImportCFDGrid1.ValidateFilesGridView.IsLastVisibleRow
                    XtraImportCFDGrid1.ValidateFilesGridView.MoveNext()
                    i += 1
                End While
                Finally
                ' The wait form shown before the Try is closed here even if the row loop throws.
                SplashScreenManager1.CloseWaitForm()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the validation fields from the first row of the service's result into every working
    ''' row whose Filename equals FileName. Columns not listed, such as num_doc, CreationDate,
    ''' CFDFileName and CFDXMLString, keep their values.
    ''' </summary>
    Private Sub RefreshdtCFDIn(ByVal dtCFDInRows As DataTable, ByVal FileName As String)
        If Not dtCFDInRows Is Nothing Then
            Dim tempRows As DataRow()
            ' Single quotes are doubled for the filter expression, so O'Brien.xml becomes
            ' 'O''Brien.xml'; a Nothing name is matched as an empty string.
            tempRows = dtCFDIn.Select(String.Format("Filename = '{0}'", If(FileName, String.Empty).Replace("'", "''")))
            For Each tempRow As DataRow In tempRows
                ' A returned table with no rows makes Rows(0) throw; inside Validate that lands in
                ' the per-row Catch and marks the row invalid.
                tempRow("CFDStruct") = dtCFDInRows.Rows(0)("CFDStruct")
                tempRow("OriginalString") = dtCFDInRows.Rows(0)("OriginalString")
                tempRow("Certificate") = dtCFDInRows.Rows(0)("Certificate")
                tempRow("Folios") = dtCFDInRows.Rows(0)("Folios")
                tempRow("DigitalSeal") = dtCFDInRows.Rows(0)("DigitalSeal")
                tempRow("BasicContent") = dtCFDInRows.Rows(0)("BasicContent")
                tempRow("IsValid") = dtCFDInRows.Rows(0)("IsValid")
                tempRow("ResultMessage") = dtCFDInRows.Rows(0)("ResultMessage")
                tempRow("Version") = dtCFDInRows.Rows(0)("Version")
                tempRow("Imported") = dtCFDInRows.Rows(0)("Imported")

                tempRow("InvoiceDate") = dtCFDInRows.Rows(0)("InvoiceDate")
                tempRow("EmisorRFC") = dtCFDInRows.Rows(0)("EmisorRFC")
                tempRow("EmisorRazonSocial") = dtCFDInRows.Rows(0)("EmisorRazonSocial")
                tempRow("EmisorEmail") = dtCFDInRows.Rows(0)("EmisorEmail")
                tempRow("ReceptorRFC") = dtCFDInRows.Rows(0)("ReceptorRFC")
                tempRow("ReceptorRazonSocial") = dtCFDInRows.Rows(0)("ReceptorRazonSocial")
                tempRow("Serie") = dtCFDInRows.Rows(0)("Serie")
                tempRow("Folio") = dtCFDInRows.Rows(0)("Folio")
                tempRow("UUID") = dtCFDInRows.Rows(0)("UUID")
                tempRow("TotalAmount") = dtCFDInRows.Rows(0)("TotalAmount")
                tempRow("Currency") = dtCFDInRows.Rows(0)("Currency")
                tempRow("IsResultSent") = dtCFDInRows.Rows(0)("IsResultSent")
                tempRow("IsActive") = dtCFDInRows.Rows(0)("IsActive")
                tempRow("CFDDirection") = dtCFDInRows.Rows(0)("CFDDirection")
            Next
        End If
    End Sub
    Private Function MessageBoxControler(ByVal MessageString As String) As String
        If m_AutoProcess Then
            MessageBoxControler = Nothing
        End If
    End Function

    ''' <summary>
    ''' Carga los archivos XML a procesar apartir de un directorio especificado
    ''' </summary>
    ''' <param name="InputDirectory">Directorio de entrada.</param>
    Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
        ' Each XML file in the top level of InputDirectory that is not already in dtCFDIn by full
        ' path is added as a new row. Progress is shown in the wait form, and every error is
        ' rethrown with a prefixed message.
        Dim xFileArray As String()
        Dim xFileInfo As FileInfo
        Dim dtCFDInRows As DataRow()
        Dim NewRow As DataRow
        Dim strWhere As String
        Dim i As Integer
        Try
            'Directorio de entrada
            If Not String.IsNullOrEmpty(InputDirectory) AndAlso Directory.Exists(InputDirectory) Then
                'Extraer archivos XML del directiorio de entrada
                xFileArray = Directory.GetFiles(InputDirectory, "*.xml")
                ' GetFiles does not search subfolders; a three-letter extension pattern such as
                ' "*.xml" also matches longer extensions that begin with it.
                If Not xFileArray Is Nothing AndAlso xFileArray.Length > 0 Then
                    SplashScreenManager1.ShowWaitForm()
                    i = 1
                    For Each strFilePath As String In xFileArray
                        SplashScreenManager1.SetWaitFormCaption(String.Format("Cargando archivo {0} de {1}...", i, xFileArray.Length))
                        SplashScreenManager1.SetWaitFormDescription(strFilePath & "...")
                        ' The quote-doubled full path is used as the duplicate key, so loading the
                        ' same folder twice adds each file only once.
                        strWhere = String.Format("{0}='{1}'", "CfdFileName", strFilePath.Replace("'", "''"))
                        dtCFDInRows = dtCFDIn.Select(strWhere)
                        ' Only paths with no existing row are added; a file renamed on disk counts
                        ' as new.
                        If Not dtCFDInRows Is Nothing AndAlso dtCFDInRows.Length = 0 Then
                            'Nuevo archivo
                            xFileInfo = New FileInfo(strFilePath)
                            If xFileInfo.Exists Then
                                NewRow = dtCFDIn.NewRow
                                NewRow("CfdFileName") = strFilePath
                                If dtCFDIn.Columns.Contains("FileName") Then
                                    NewRow("FileName") = xFileInfo.Name
                                End If
                                NewRow("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(xFileInfo.FullName, Nothing)
                                dtCFDIn.Rows.Add(NewRow)
                            End If
                        End If
                        ' The counter advances for skipped files too, so the caption always counts
                        ' against the folder's full file list.
                        i += 1
                    Next
                End If
            Else
                'Error: directiorio inválido
                Throw New Exception("El directorio especificado es inválido.")
            End If
        Catch ex As Exception
            ' Wrapping keeps only the message text: an invalid folder reaches the caller as
            ' "CLS_ImportCFDBAL.LoadFilesFromDirectory: El directorio especificado es inválido.",
            ' and the original exception type and stack are lost.
            Dim ErrString As String = String.Format("CLS_ImportCFDBAL.LoadFilesFromDirectory: {0}", ex.Message)
            Console.WriteLine(ErrString)
            Throw New Exception(ErrString)
        Finally
            ' The wait form is closed here as well when loading fails, so it is never left open
            ' after an error.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Function

End Class
