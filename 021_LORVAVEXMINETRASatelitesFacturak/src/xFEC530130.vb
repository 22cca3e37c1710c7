Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.CoreFoundationService
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacturakService
Imports LORVAVEX.MINETRA.WinForms.Common

''' <summary>
''' Lists the template requests sent to the support centre, takes each one's status from the
''' service, and installs finished templates as RPT layouts for an operation or a print rule.
''' </summary>
Public Class xFEC530130
    '+---------------------------------------------------------------------------+
    '| GridCheckMarksSelection (Variable)                                        |
    '|                                                                           |
    '| Funciona para obtener información de las filas seleccionadas en el grid   |
    '+---------------------------------------------------------------------------+
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    '+---------------------------------------------------------------------------+
    '| xFEC530130_Activated (Evento)                                             |
    '|                                                                           |
    '| Carga los datos en el grid con LoadDatasource                             |
    '+---------------------------------------------------------------------------+
    Private Sub xFEC530130_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires every time the form regains focus, so bStart limits the load to the
        ' first activation.
        If Me.bStart Then
            Me.bStart = False
            ' bEnableEvents stays off during the load and the Finally turns it back on even when
            ' loading fails.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                ' LoadDatasource shows its own errors instead of throwing, so the selection helper
                ' is still created when loading fails. The install button and SelectionIsValid
                ' both use it.
                Try
                    'CARGAR INFORMACIÓN EN EL GRID
                    Me.LoadDatasource()
                    'INICIALIZAR VARIABLES
                    Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(ReceivedTemplatesGridView)
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC530120_Activated: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
    '+---------------------------------------------------------------------------+
    '| VerifyBarButtonItem_ItemClick (Evento)                                    |
    '|                                                                           |
    '+---------------------------------------------------------------------------+
    Private Sub VerifyBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerifyBarButtonItem.ItemClick
        ' Builds the lookups again and asks the service once more for the status of every request.
        Try
            'CARGAR INFORMACIÓN EN EL GRID
            Me.LoadDatasource()
        Catch ex As Exception
            MessageBox.Show(String.Format("VerifyBarButtonItem_ItemClick: {0}", ex.Message))
        Finally
            Me.SetProgramMessage("")
        End Try
    End Sub
    '+---------------------------------------------------------------------------+
    '| InstallBarButtonItem_ItemClick (Evento)                                   |
    '|                                                                           |
    '+---------------------------------------------------------------------------+
    Private Sub InstallBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles InstallBarButtonItem.ItemClick
        Try
            'VALIDAR QUE SE ENCUETREN FILAS SELECCIONADAS
            If SelectionIsValid() Then
                'INSTALAR CADA PLANTILLA SELECCIONADA
                Dim facturakService As New CLS_FacturakServiceProxy()
                facturakService.ActiveService = facturakService.FacturakServiceActive()
                Dim reportInfo As New FacturakService.CLS_ReportInfo
                Dim books As New CLS_Book
                Dim idRequest
                Dim allInstalled As Boolean = True
                Dim anyInstalled As Boolean = False
                ' SelectionIsValid returns False when no rows are checked, so this loop always
                ' has rows to install.
                For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                    Dim installed As Integer = -1
                    idRequest = Me.TempGridCheckMarksSelection.GetSelectedRow(i)("idRequest")
                    ' The file name and RPT data to install come from the service, keyed by
                    ' idRequest and not by the grid row.
                    reportInfo = facturakService.GetReportInfo(idRequest)
                    Dim idOperation = Me.TempGridCheckMarksSelection.GetSelectedRow(i)("idOperation")
                    ' The values 1 and 2 match the Tipo lookup built in LoadDatasource. Rows with
                    ' any other type are skipped without a message.
                    If Me.TempGridCheckMarksSelection.GetSelectedRow(i)("type") = 1 Then 'TIPO OPERACION - INSTALAR OPERACION
                        ' The key "eFact" or "PrintTemplate" is used both to look up the
                        ' attachment and to choose which layout record UploadFileOperation
                        ' updates, so it must match exactly.
                        installed = UploadFileOperation(reportInfo, "eFact", idOperation)
                    ElseIf Me.TempGridCheckMarksSelection.GetSelectedRow(i)("type") = 2 Then 'TIPO REGLA DE IMPRESION - INSTALAR REGLA DE IMPRESION
                        installed = UploadFileOperation(reportInfo, "PrintTemplate", idOperation)
                    End If
                    If installed = 0 Then allInstalled = False
                    If installed = 1 Then anyInstalled = True
                Next
                ' UploadFileOperation shows its own errors and returns 0 for a row that was
                ' cancelled, too large or failed; then this message is not shown.
                If allInstalled Then MessageBox.Show("Plantilla(s) instalada(s) correctamente.", "Información")
                ' Once every row is done, the form closes with OK if any template was installed.
                If anyInstalled Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("InstallBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
    '+---------------------------------------------------------------------------+
    '| LoadDatasource()                                                          |
    '|                                                                           |
    '| Carga los datos en el grid                                                |
    '+---------------------------------------------------------------------------+
    Private Sub LoadDatasource()
        Try
            'DISPLAY PROGRAM MESSAGE
            Me.SetProgramMessage("Obteniendo las solicitudes de plantillas enviadas...")
            'OBTENER LISTA CON SOLICITUDES DE PLANTILLAS
            Dim templateRequestList As DataTable
            Dim objRequestTemplate As New CLS_RequestTemplateBAL
            ' The returned table must hold idRequest and status (written below), plus the fields
            ' the grid columns bind: NUM_DOC, name, type and idOperation.
            templateRequestList = objRequestTemplate.GetRequestTable()
            'OBTENER LISTA DE STATUS
            Dim statusTable As New DataTable
            ' Columns added without a type hold String values. Status 0 means Pendiente and 1
            ' means Terminado, and SelectionIsValid blocks 0.
            statusTable.Columns.Add("Num_Doc")
            statusTable.Columns.Add("Status")
            Dim statusRow As DataRow
            statusRow = statusTable.NewRow
            statusRow.Item("Num_Doc") = 0
            statusRow.Item("Status") = "Pendiente"
            statusTable.Rows.Add(statusRow)
            statusRow = statusTable.NewRow
            statusRow.Item("Num_Doc") = 1
            statusRow.Item("Status") = "Terminado"
            statusTable.Rows.Add(statusRow)
            StatusRepositoryItemLookUpEdit.DataSource = statusTable
            'Ponemos las propiedades para mostrar la información del combo
            StatusRepositoryItemLookUpEdit.ValueMember = "Num_Doc"
            StatusRepositoryItemLookUpEdit.DisplayMember = "Status"
            'LLENAR TABLA TIPOS DE PLANTILLAS
            Dim tipoPlantillaTable As New DataTable
            ' These type codes must match the checks in InstallBarButtonItem_ItemClick.
            tipoPlantillaTable.Columns.Add("Num_Doc")
            tipoPlantillaTable.Columns.Add("Tipo")
            Dim tipoRow As DataRow
            tipoRow = tipoPlantillaTable.NewRow
            tipoRow.Item("Num_Doc") = 1
            tipoRow.Item("Tipo") = "Operación"
            tipoPlantillaTable.Rows.Add(tipoRow)
            tipoRow = tipoPlantillaTable.NewRow
            tipoRow.Item("Num_Doc") = 2
            tipoRow.Item("Tipo") = "Regla de Impresión"
            tipoPlantillaTable.Rows.Add(tipoRow)
            TipoRepositoryItemLookUpEdit.DataSource = tipoPlantillaTable
            'Ponemos las propiedades para mostrar la información del combo
            TipoRepositoryItemLookUpEdit.ValueMember = "Num_Doc"
            TipoRepositoryItemLookUpEdit.DisplayMember = "Tipo"
            'OBTENER STATUS
            Dim facturakService As New CLS_FacturakServiceProxy()
            ' The service proxy is set up once, then called once per request row.
            facturakService.ActiveService = facturakService.FacturakServiceActive()
            'ASIGNAR STATUS AL GRID
            For Each Row As DataRow In templateRequestList.Rows
                Dim status = facturakService.GetStatusForRequest(Row("idRequest"))
                ' The status from the service replaces the value that came in the table before the
                ' grid is bound, so the grid and SelectionIsValid work from the service status.
                Row("status") = status
            Next
            'LLENAR GRID
            ReceivedTemplatesGridControl.DataSource = templateRequestList
        Catch ex As Exception
            ' On failure the grid keeps whatever data source it had before.
            MessageBox.Show(String.Format("LoadDatasource: {0}", ex.Message))
        End Try
    End Sub
    '+---------------------------------------------------------------------------+
    '| SelectionIsValid() Boolean                                                |
    '|                                                                           |
    '+---------------------------------------------------------------------------+
    ''' <summary>
    ''' function that validates the selection of the grid.
    ''' </summary>
    ''' <returns>True/False</returns>
    Private Function SelectionIsValid() As Boolean
        Try
            ' Exit Function and the Catch both return the default False. Only a pass with at least
            ' one row and no row in status 0 returns True.
            If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Seleccione al menos una plantilla.")
                Exit Function
            End If
            For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                If Me.TempGridCheckMarksSelection.GetSelectedRow(i)("status") = 0 Then 'PENDIENTE
                    MessageBox.Show("Se ha seleccionado una plantilla que no ha sido modificada por el servicio de soporte, favor de seleccionar únicamente los terminados en estatus Terminado.")
                    Exit Function
                End If
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("SelectionIsValid: {0}", ex.Message))
        End Try
    End Function
    '+---------------------------------------------------------------------------+
    '| UploadFileOperation(reportInfo As CLS_ReportInfo, type As String, idOperation As Integer) Integer |
    '|                                                                           |
    '+---------------------------------------------------------------------------+
    ''' <summary>
    ''' Funcion que validad y subir el archivo a la operacion. (Crystal Reports)
    ''' </summary>
    ''' <returns>Retorna uno (1) si el archivo se publicó correctamente; si no, cero (0).</returns>
    Private Function UploadFileOperation(ByVal reportInfo As FacturakService.CLS_ReportInfo, ByVal type As String, idOperation As Integer) As Integer

        ' Only a successful save returns 1; every other path returns the default 0.
        Try

            Dim objFuleAttachBAL As New CLS_FileAttach
            Dim objFuleAttachSave As CLS_FileAttachInfo
            objFuleAttachSave = objFuleAttachBAL.GetFileAttach(type, idOperation, False)
            ' When no attachment record is found for this key and operation, nothing is installed
            ' and no message is shown.
            If Not objFuleAttachSave Is Nothing Then
                objFuleAttachSave.FileName = reportInfo.fileName
                objFuleAttachSave.FileData = reportInfo.fileData
                objFuleAttachSave.ContentType = "RPT"

                ' 3 * 1024 * 1024 = 3,145,728 bytes. A larger file skips only this row.
                If objFuleAttachSave.FileData.Length > 3 * 1024 * 1024 Then
                    MessageBox.Show("El archivo no puede ser mayor a 3 MB", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                ' Id > 0 means an RPT was already published. Answering No skips only this row.
                If objFuleAttachSave.Id > 0 Then
                    If MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Function
                    End If
                End If
                Try

                    ' IdSec of the attachment, not the idOperation argument, selects the voucher
                    ' type or print template record to update.
                    Dim iIdOperation As Integer = objFuleAttachSave.IdSec
                    ' The file is saved before the layout is updated. If the update then fails,
                    ' the saved attachment stays and the inner Catch only shows the message.
                    objFuleAttachBAL.Save(objFuleAttachSave)

                    If type = "eFact" Then
                        Dim tipocomprobanteBAL As New CLS_TipoComprobanteBAL
                        Dim tipocomprobante As New CLS_TipoComprobanteInfo
                        tipocomprobante = tipocomprobanteBAL.GetTipoComprobante(iIdOperation)
                        tipocomprobante.ReportType = "Rpt"
                        tipocomprobante.ReportName = objFuleAttachSave.FileName
                        tipocomprobanteBAL.SaveReportLayout(tipocomprobante, tipocomprobante.Report)
                    ElseIf type = "PrintTemplate" Then
                        Dim templateBAL As New CLS_PrintTemplateBAL
                        Dim template As New CLS_PrintTemplateInfo
                        template = templateBAL.GetPrintTemplate(iIdOperation)
                        template.ReportType = "Rpt"
                        template.ReportName = objFuleAttachSave.FileName
                        templateBAL.SaveReportLayout(template, template.Report)
                    End If
                    MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The caller closes the form with OK after the last selected row.
                    Return 1
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("UploadFileOperation: {0}", ex.Message))
        End Try
    End Function

End Class
