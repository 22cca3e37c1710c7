' Installs report templates that a remote service returns for earlier template requests. On first
' activation the form loads the request table, asks the service for each request's status and
' binds the rows to a grid with check marks; the Verify button repeats that load. Install checks
' the selection first. Then, for each checked row, it fetches the report file from the service and
' passes it to UploadFileOperation. That method stores the file as an attachment and points the
' matching document type or print template at it. The selection check and the install loop both
' use the check-mark helper created on activation, so activation must have run first.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacturakService
Public Class xFEC530130
    ''' <summary>
    ''' Tracks which grid rows are checked. It is created once, in the first activation, and read by
    ''' SelectionIsValid and the install loop.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' The body runs only on the first activation, because bStart is cleared at once. bEnableEvents
    ''' is held False while loading so handlers that test it stay idle, and Finally restores it even
    ''' when loading fails.
    ''' </summary>
    Private Sub xFEC530130_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not bStart Then Return
        bStart = False
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name
        Try
            LoadDatasource()
            ' Created only here, so a later reload through Verify keeps the same helper over the
            ' same grid view.
            TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(ReceivedTemplatesGridView)
        Catch ex As Exception
            MessageBox.Show("xFEC530120_Activated: " & ex.Message)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the grid to a freshly built table, so statuses reported by the service are read
    ''' again.
    ''' </summary>
    Private Sub VerifyBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerifyBarButtonItem.ItemClick
        Try
            LoadDatasource()
        Catch ex As Exception
            MessageBox.Show("VerifyBarButtonItem_ItemClick: " & ex.Message)
        Finally
            SetProgramMessage("")
        End Try
    End Sub

    Private Sub InstallBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles InstallBarButtonItem.ItemClick
        Try
            ' SelectionIsValid returns False when no row or a Pendiente row is checked or the
            ' check throws, so nothing is installed.
            If Not SelectionIsValid() Then Return
            Dim oFacturakServiceProxy As New CLS_FacturakServiceProxy
            oFacturakServiceProxy.ActiveService = oFacturakServiceProxy.FacturakServiceActive()
            Dim oReportInfo As CLS_ReportInfo = New CLS_ReportInfo()
            Dim oBook As CLS_Book = New CLS_Book()
            ' bAllInstalled turns False if any row returns 0, and bAnyInstalled turns True if any
            ' row returns 1. A row whose type is neither 1 nor 2 leaves iInstalled at -1 and
            ' changes neither flag. Example: rows returning 1, 0, 1 show no success message but
            ' still close the form with OK.
            Dim bAllInstalled As Boolean = True
            Dim bAnyInstalled As Boolean = False
            For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Dim iRequestId = TempGridCheckMarksSelection.GetSelectedRow(i)("idRequest")
                Dim iInstalled As Integer = -1
                ' The report file is fetched from the service by request id, while idOperation
                ' picks which local attachment record receives it.
                oReportInfo = oFacturakServiceProxy.GetReportInfo(CInt(iRequestId))
                Dim idOperation = TempGridCheckMarksSelection.GetSelectedRow(i)("idOperation")
                ' Type 1 (shown as Operación) maps to the eFact attachment kind and type 2 (Regla
                ' de Impresión) to PrintTemplate, matching the type lookup built in
                ' LoadDatasource.
                If TempGridCheckMarksSelection.GetSelectedRow(i)("type") = 1 Then
                    iInstalled = UploadFileOperation(oReportInfo, "eFact", CInt(idOperation))
                ElseIf TempGridCheckMarksSelection.GetSelectedRow(i)("type") = 2 Then
                    iInstalled = UploadFileOperation(oReportInfo, "PrintTemplate", CInt(idOperation))
                End If
                If iInstalled = 0 Then bAllInstalled = False
                If iInstalled = 1 Then bAnyInstalled = True
            Next
            If bAllInstalled Then MessageBox.Show("Plantilla(s) instalada(s) correctamente.", "Información")
            If bAnyInstalled Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("InstallBarButtonItem_ItemClick: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the grid data in order: request rows first, then the two lookup tables that turn
    ''' numeric status and type codes into text, then one service call per request to overwrite the
    ''' row's status. The grid is bound last, so an exception midway leaves the previous data source
    ''' in place and only shows a message.
    ''' </summary>
    Private Sub LoadDatasource()
        Try
            SetProgramMessage("Obteniendo las solicitudes de plantillas enviadas...")
            Dim oCLS_RequestTemplateBAL As CLS_RequestTemplateBAL = New CLS_RequestTemplateBAL()
            Dim oDataTable As System.Data.DataTable = oCLS_RequestTemplateBAL.GetRequestTable()
            Dim statusTable As System.Data.DataTable = New System.Data.DataTable()
            statusTable.Columns.Add("Num_Doc")
            statusTable.Columns.Add("Status")
            Dim statusRow As System.Data.DataRow = statusTable.NewRow()
            statusRow("Num_Doc") = 0
            statusRow("Status") = "Pendiente"
            statusTable.Rows.Add(statusRow)
            statusRow = statusTable.NewRow()
            statusRow("Num_Doc") = 1
            statusRow("Status") = "Terminado"
            statusTable.Rows.Add(statusRow)
            Me.StatusRepositoryItemLookUpEdit.DataSource = statusTable
            Me.StatusRepositoryItemLookUpEdit.ValueMember = "Num_Doc"
            Me.StatusRepositoryItemLookUpEdit.DisplayMember = "Status"
            Dim typeTable As System.Data.DataTable = New System.Data.DataTable()
            typeTable.Columns.Add("Num_Doc")
            typeTable.Columns.Add("Tipo")
            Dim typeRow As System.Data.DataRow = typeTable.NewRow()
            typeRow("Num_Doc") = 1
            typeRow("Tipo") = "Operación"
            typeTable.Rows.Add(typeRow)
            typeRow = typeTable.NewRow()
            typeRow("Num_Doc") = 2
            typeRow("Tipo") = "Regla de Impresión"
            typeTable.Rows.Add(typeRow)
            Me.TipoRepositoryItemLookUpEdit.DataSource = typeTable
            Me.TipoRepositoryItemLookUpEdit.ValueMember = "Num_Doc"
            Me.TipoRepositoryItemLookUpEdit.DisplayMember = "Tipo"
            Dim oFacturakServiceProxy As New CLS_FacturakServiceProxy
            oFacturakServiceProxy.ActiveService = oFacturakServiceProxy.FacturakServiceActive()
            ' Makes one service call per row, so load time grows with the number of requests. The
            ' value written to status here is what SelectionIsValid compares against 0
            ' (Pendiente).
            For Each row As System.Data.DataRow In oDataTable.Rows
                Dim iStatusId As Integer = oFacturakServiceProxy.GetStatusForRequest(CInt(row("idRequest")))
                row("status") = iStatusId
            Next
            Me.ReceivedTemplatesGridControl.DataSource = oDataTable
        Catch ex As Exception
            MessageBox.Show("LoadDatasource: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when at least one row is checked and none has status 0. Every Exit
    ''' Function path, and the catch, leave the Boolean result at its default False.
    ''' </summary>
    Private Function SelectionIsValid() As Boolean
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Seleccione al menos una plantilla.")
                Exit Function
            End If
            For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                If TempGridCheckMarksSelection.GetSelectedRow(i)("status") = 0 Then
                    MessageBox.Show("Se ha seleccionado una plantilla que no ha sido modificada por el servicio de soporte, favor de seleccionar únicamente los terminados en estatus Terminado.")
                    Exit Function
                End If
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show("SelectionIsValid: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 after a successful save, otherwise 0.
    ''' </summary>
    Private Function UploadFileOperation(ByVal reportInfo As CLS_ReportInfo, ByVal type As String, ByVal idOperation As Integer) As Integer
        ' Every Exit Try path returns 0, because the function result keeps its Integer default.
        ' These paths are: no attachment record found, a file over the size limit, the user
        ' declining to replace, or any exception.
        Try
            Dim oFileAttach As New CLS_FileAttach
            ' The returned record's IdSec later identifies which document type or print template
            ' gets its layout updated.
            Dim oFileAttachInfo As CLS_FileAttachInfo = oFileAttach.GetFileAttach(type, idOperation, False)
            If oFileAttachInfo Is Nothing Then Exit Try
            oFileAttachInfo.FileName = reportInfo.fileName
            oFileAttachInfo.FileData = reportInfo.fileData
            oFileAttachInfo.ContentType = "RPT"

            ' The limit is 3 * 1024 * 1024 = 3,145,728 bytes, so a 3,145,729-byte file is rejected
            ' with a message and nothing is saved.
            If oFileAttachInfo.FileData.Length > 3 * 1024 * 1024 Then
                MessageBox.Show("El archivo no puede ser mayor a 3 MB", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ' An Id above zero means an attachment is already published, so replacing it needs the
            ' user's confirmation. An Id of zero or less saves without asking.
            If Not (oFileAttachInfo.Id <= 0) Then
                If MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Try
            End If
            Try
                ' IdSec is read before Save, so the id used below is the one the record had when
                ' it was fetched.
                Dim oComprobanteId As Integer = oFileAttachInfo.IdSec
                oFileAttach.Save(oFileAttachInfo)
                ' After the attachment is saved, the owning record is switched to an Rpt layout
                ' named after the file. If this step throws, the attachment stays saved but the
                ' inner catch shows the message and 0 is returned.
                If type = "eFact" Then
                    Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim oTipoComprobante As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteInfo()
                    oTipoComprobante = oTipoComprobanteBAL.GetTipoComprobante(oComprobanteId)
                    oTipoComprobante.ReportType = "Rpt"
                    oTipoComprobante.ReportName = oFileAttachInfo.FileName
                    oTipoComprobanteBAL.SaveReportLayout(oTipoComprobante, oTipoComprobante.Report)
                ElseIf type = "PrintTemplate" Then
                    Dim oTemplateBAL As New CLS_PrintTemplateBAL
                    Dim oTemplate As CLS_PrintTemplateInfo = New CLS_PrintTemplateInfo()
                    oTemplate = oTemplateBAL.GetPrintTemplate(oComprobanteId)
                    oTemplate.ReportType = "Rpt"
                    oTemplate.ReportName = oFileAttachInfo.FileName
                    oTemplateBAL.SaveReportLayout(oTemplate, oTemplate.Report)
                End If

                MessageBox.Show("Archivo de Crystal Reports publicado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' After a successful save the result is 1 and the caller closes the form with OK.
                Return 1
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Catch ex As Exception
            MessageBox.Show("UploadFileOperation: " & ex.Message)
        End Try
    End Function
End Class
