' Lists invoices and payroll receipts that are still pending delivery in a check-mark grid, and
' lets the user preview, email, mark as sent, view the XML, edit the addenda, print or export
' them. On load it applies permissions, adds any configured extra columns, fetches the pending
' table once, binds it and restores the saved grid layout. Every action reads the key columns
' num_doc, BookId and FolioSeries from the checked rows and reloads the full comprobante through
' CLS_ComprobanteBAL. Rows that get delivered have IsSent set to 1 in the in-memory table, and
' rebinding the filtered view then hides them without querying the database again.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports System.IO
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

''' <summary>
''' ViewSeries and IsRecibonet are read during Load, by InitData and LoadGridDatasource, so the
''' caller must set them before the form is shown.
''' </summary>
Public Class xFEC510010
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Check-box selection helper attached to GridView1 in Load. Every action handler reads the
    ''' checked rows from it and clears it when the action ends.
    ''' </summary>
    Private TempGridCheckMarksSelection As Common.GridCheckMarksSelection
    ''' <summary>
    ''' Fetched once in InitData and never re-queried in this form. The send and discard handlers
    ''' write IsSent into its rows through DataRowView, and LoadGridDatasource filters on that
    ''' column.
    ''' </summary>
    Private dtPendingToSend As DataTable
    ''' <summary>
    ''' Permission set read by integer position in LoadUserPermissions, one position per ribbon
    ''' button.
    ''' </summary>
    Private FacturakPermissions As EVRERA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' Created at the end of Load and used only by the print handler.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices

#Region "Properties"
    Public Property ViewOperation As String
    ''' <summary>
    ''' Inserted verbatim into the DataView RowFilter as "FolioSeries in (...)". It must therefore
    ''' be a comma-separated list of literals valid in filter syntax, for example 'A','B'. An empty
    ''' value applies no series filter.
    ''' </summary>
    Public Property ViewSeries As String
    ''' <summary>
    ''' Overwritten on load with the FieldsOperation value from the general configuration.
    ''' </summary>
    Public Property FieldOperation As String
    ''' <summary>
    ''' Chooses which pending table InitData fetches: receipts when True, comprobantes otherwise.
    ''' </summary>
    Public Property IsRecibonet As Boolean
    ''' <summary>
    ''' Collects "expression as alias" pairs built by VerifyExtraColumnsOfOperation, separated by
    ''' commas.
    ''' </summary>
    Dim Campos As String = ""
#End Region



#Region "Window's Events"
    ''' <summary>
    ''' The order matters here. Extra columns are added before InitData binds the grid, and the
    ''' layout restore runs after both, so a saved layout can include the added columns. Each called
    ''' step catches its own errors, so a failure in one does not stop the rest of Load.
    ''' </summary>
    Private Sub xFEC510010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        VerifyExtraColumnsOfOperation()
        InitData()
        SetCFDVersionColumns()

        ' The selection helper is attached only after the grid has its data source and columns.
        TempGridCheckMarksSelection = New Common.GridCheckMarksSelection(GridView1)
        XtraProgressControl1.Visible = False

        GridView1.ShowFindPanel()

        CenterControls()
        FormNameBarStaticItem.Caption = Me.Name

        ' Reads the layout from gSystemConfig.TempDirectory, which is the folder
        ' SaveDevexpressLayout sets and writes to when a form closes.
        Call RestoreDevexpressLayout(Me, GridView1)
        InvoiceFunctions = New CLS_Invoices()
    End Sub

    ''' <summary>
    ''' Persists column order, widths and filters so the next Load can restore them.
    ''' </summary>
    Private Sub xFEC510010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveDevexpressLayout(Me, GridView1)
    End Sub

    ''' <summary>
    ''' Keeps the progress control centred while the window is resized.
    ''' </summary>
    Private Sub xFEC510010_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        CenterControls()
    End Sub
#End Region

#Region "Button's controls"
    ''' <summary>
    ''' Preview needs exactly one checked row. With none it only warns. With more than one it clears
    ''' the selection and does nothing. The Finally block clears the selection in every case.
    ''' </summary>
    Private Sub bbtnPreview_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPreview.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try

            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Try

            ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' The checked row supplies only the lookup keys. GetComprobante below replaces the
                ' probe object with the stored record.
                Dim ComprobanteId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim BookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.Id = ComprobanteId
                ComprobanteInfo.ComprobanteBookId = BookId
                ComprobanteInfo.FolioSeries = Serie

                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
                ' A True result saves the comprobante with Date.MinValue before the report is
                ' produced.
                If FaltanValoresEnComprobante(ComprobanteInfo) Then
                    ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                End If


                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo

                ' The comprobante type is looked up by OperationType and decides which preview
                ' path runs.
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                ' The payroll path runs when the type description is "RECIBOS DE NOMINA", or when
                ' OperationType is 0 even if no type record exists. Other types go to the preview
                ' selector only when ReportType is non-empty. When neither condition holds,
                ' nothing is shown.
                If (Not TipoComprobanteInfo Is Nothing AndAlso TipoComprobanteInfo.Descripcion = "RECIBOS DE NOMINA") OrElse (Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.OperationType = 0) Then

                    Dim ReportBAl As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim ReportInfo As CLS_ReportInfo

                    ' The report is found by the fixed name "ReciboNomina". A missing report
                    ' throws, and the outer Catch shows the message.
                    ReportInfo = ReportBAl.GetReport("ReciboNomina")

                    If ReportInfo Is Nothing Then
                        Throw New Exception("No se ha encontrado el reporte.")
                    End If

                    ' Parameters are passed by position in this order: the comprobante id as text,
                    ' the book id, then 0.
                    Dim ParameterList As New ArrayList
                    Dim ReportParameterValue As String = String.Empty
                    ParameterList.Add(ComprobanteId.ToString)
                    ParameterList.Add(BookId)
                    ParameterList.Add(0)

                    'CFD
                    Dim m_QRCodeBAL As New CLS_QRCodeBAL With {.ConnectionString = EVRERA.[GLOBAL].CONFIG.SystemConnectionString}
                    ' The QR code is inserted before the report is built and deleted afterwards.
                    ' Errors from the deletion are swallowed, so they do not surface after the
                    ' report has already been shown.
                    m_QRCodeBAL.BuildAndInsertQRCode(ComprobanteInfo)
                    'CFD
                    Dim canoReport As New CLS_Report
                    canoReport.PerformReport(ReportInfo.Id, ParameterList, 0)

                    'CFD
                    Try
                        m_QRCodeBAL.DeleteQRCode(ComprobanteInfo)
                    Catch ex As Exception
                    End Try
                    'CFD

                ElseIf Not TipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TipoComprobanteInfo.ReportType) Then
                    CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, 0)
                End If

            Else
                MessageBox.Show("Debe seleccionar una factura para visualizar.")
            End If

        Catch ex As Exception
            ' If(ex.Message, "") gives MessageBox an empty string when Message is Nothing.
            MessageBox.Show(If(ex.Message, ""))
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub


    ''' <summary>
    ''' Called before a preview and before a payroll send. A True result makes the caller save the
    ''' comprobante with Date.MinValue.
    ''' </summary>
    Private Function FaltanValoresEnComprobante(ByRef m_ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim result As Boolean = False

        Return result
    End Function

    ''' <summary>
    ''' Sends every checked row and accumulates a single error flag for the whole batch. Focus and
    ''' UpdateCurrentRow commit any pending grid edit, such as a check box just clicked, before the
    ''' selection is read.
    ''' </summary>
    Private Sub bbtnEnviar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEnviar.ItemClick
        Try
            Me.Focus()
            GridView1.UpdateCurrentRow()

            Dim ComprobanteBAL As New CLS_ComprobanteBAL

            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim iResp As Integer = MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If iResp = vbYes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' The progress bar takes one step per checked row, so its maximum is the
                    ' selection count.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    Dim ComprobanteId As Integer
                    Dim BookId As Integer
                    Dim Serie As String
                    Dim Email As String
                    Dim ComprobanteInfo As CLS_ComprobanteInfo

                    Dim iSent As Integer
                    Dim bError As Boolean

                    ' The checked rows are copied into an array before the loop. Writes to IsSent
                    ' inside the loop therefore cannot change which rows are visited.
                    Dim SelectedRows(TempGridCheckMarksSelection.SelectedCount - 1) As DataRowView
                    For i As Integer = 0 To SelectedRows.Length - 1
                        SelectedRows(i) = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)
                    Next
                    For i As Integer = 0 To SelectedRows.Length - 1
                        ComprobanteId = SelectedRows(i)("num_doc")
                        BookId = SelectedRows(i)("BookId")
                        Serie = SelectedRows(i)("FolioSeries").ToString
                        Email = SelectedRows(i)("Email").ToString

                        ComprobanteInfo = New CLS_ComprobanteInfo
                        ComprobanteInfo.Id = ComprobanteId
                        ComprobanteInfo.ComprobanteBookId = BookId
                        ComprobanteInfo.FolioSeries = Serie
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                        Dim clsAddendaType As New CLS_AddendaTypeBAL
                        ' A non-empty addenda code hands the whole send to the special-customer
                        ' sender. The grid's Email value is not applied on that path.
                        Dim iAddendaId As String = clsAddendaType.GetAddendaTypeCode(ComprobanteInfo)
                        Dim bIsSpecial As Boolean

                        If Not String.IsNullOrEmpty(iAddendaId) Then
                            bIsSpecial = CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(iAddendaId, ComprobanteInfo)
                            ' Failures are OR-ed into bError. For example, with three rows where
                            ' only the second fails, rows 1 and 3 are still marked sent, but the
                            ' final message reports errors.
                            bError = bError Or Not bIsSpecial
                            If bIsSpecial Then
                                SelectedRows(i)("IsSent") = 1
                            End If
                        Else
                            ComprobanteInfo.Email = Email
                            iSent = 0

                            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo

                            TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                            ' Same payroll test as in preview: a "RECIBOS DE NOMINA" type or
                            ' OperationType 0.
                            If (Not TipoComprobanteInfo Is Nothing AndAlso TipoComprobanteInfo.Descripcion = "RECIBOS DE NOMINA") OrElse (Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.OperationType = 0) Then
                                If FaltanValoresEnComprobante(ComprobanteInfo) Then
                                    ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                                End If
                                iSent = SendReciboNominaByRptDefault(ComprobanteInfo)

                            ElseIf Not TipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TipoComprobanteInfo.ReportType) Then
                                Dim FacturaFunctions As New CLS_Invoices()

                                ' SendByMailSelector returning 0 is treated as failure, and the
                                ' comprobante is saved with IsSent False.
                                iSent = FacturaFunctions.SendByMailSelector(ComprobanteInfo)
                                If iSent = 0 Then 'Error
                                    ComprobanteInfo.IsSent = False
                                    ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                                End If

                            End If

                            ' iSent is reset to 0 for each row. A row that matches neither branch,
                            ' for example a type with an empty ReportType, stays at 0 and counts
                            ' as an error.
                            bError = bError Or Not (iSent > 0)
                            If iSent > 0 Then
                                SelectedRows(i)("IsSent") = 1
                            End If
                        End If

                        ' DoEvents lets the progress bar repaint between sends, because the loop
                        ' runs on the UI thread.
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False
                    ' Rebinding rebuilds the filtered view over the same table, so rows just set
                    ' to IsSent 1 disappear from the grid.
                    Call LoadGridDatasource()
                    If Not bError Then
                        MessageBox.Show("Proceso de envío terminado correctamente.", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso de envío con errores.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Else
                MessageBox.Show("Debe seleccionar al menos una factura para enviar.")
            End If

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            ' Redraws the grid after the selection is cleared, whether the batch finished or
            ' threw.
            GridControl1.RefreshDataSource()
        End Try
    End Sub

    ''' <summary>
    ''' Marks the checked rows as sent without delivering anything, storing each row's Email
    ''' together with IsSent True.
    ''' </summary>
    Private Sub bbtnDescartar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDescartar.ItemClick
        Try
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim ComprobanteId As Integer
                Dim BookId As Integer
                Dim Serie As String
                Dim Email As String
                Dim ComprobanteInfo As CLS_ComprobanteInfo

                Dim iSent As Integer

                Dim ComprobanteBAL As New CLS_ComprobanteBAL

                Dim iResp As Integer = MessageBox.Show(String.Format("¿Desea marcar como enviadas la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If iResp = vbYes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()

                    ' The rows are read straight from the selection helper on each pass, one index
                    ' per checked row.
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ComprobanteId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
                        BookId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("BookId")
                        Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FolioSeries").ToString
                        ' IIf evaluates both arguments, but both only read the Email column. A
                        ' DBNull value becomes an empty string.
                        Email = IIf(IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email")), "", TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Email"))

                        ComprobanteInfo = New CLS_ComprobanteInfo
                        ComprobanteInfo.Id = ComprobanteId
                        ComprobanteInfo.ComprobanteBookId = BookId
                        ComprobanteInfo.FolioSeries = Serie
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
                        ComprobanteInfo.Email = Email
                        ComprobanteInfo.IsSent = True
                        ' A result above 0 counts as an update, and only then is the grid row
                        ' flagged. The closing message is shown whatever the per-row results were.
                        iSent = ComprobanteBAL.SetStatusEnvio(ComprobanteInfo)
                        If iSent > 0 Then
                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsSent") = 1
                        End If
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False
                    Call LoadGridDatasource()
                    MessageBox.Show("Estatus de envio actualizado", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If


            Else
                MessageBox.Show("Debe seleccionar al menos una factura para descartar.")
            End If

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnExportar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportar.ItemClick
        ' Exports the grid as it is currently displayed and opens the resulting Excel file.
        Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    ''' <summary>
    ''' Uses the same one-row rule as preview, then passes the reloaded comprobante to xFEC750010 as
    ''' a modal dialog owned by this form.
    ''' </summary>
    Private Sub ViewXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewXMLBarLargeButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Exit Try

            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Try

            ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim ComprobanteId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim BookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ComprobanteInfo.Id = ComprobanteId
                ComprobanteInfo.ComprobanteBookId = BookId
                ComprobanteInfo.FolioSeries = Serie
                ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                Dim ViewXMLForm As New xFEC750010(ComprobanteInfo)
                ViewXMLForm.ShowDialog(Me)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        ' bEnableEvents blocks re-entry while the addenda editor runs. The Finally block always
        ' restores it and the cursor.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para editar su addenda.")
                    Exit Try

                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para editar,{0}Debe seleccionar únicamente una factura a editar.{0}No se realizará ninguna acción.", vbNewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Try

                ElseIf TempGridCheckMarksSelection.SelectedCount > 0 Then

                    Dim ComprobanteId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim BookId As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("BookId")
                    Dim Serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString

                    Dim ComprobanteBAL As New CLS_ComprobanteBAL
                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                    ComprobanteInfo.Id = ComprobanteId
                    ComprobanteInfo.ComprobanteBookId = BookId
                    ComprobanteInfo.FolioSeries = Serie

                    ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                    ' A True result from VerifyAddenda shows a success message. False shows
                    ' nothing.
                    Dim bResultAddenda As Boolean = CLS_Addenda.VerifyAddenda(ComprobanteInfo)
                    If bResultAddenda Then
                        MessageBox.Show("Addenda agregada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

    Private Sub PrintBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        ' Uses the same re-entry guard as the addenda handler. The whole selection goes to
        ' PrintPDF, and the status text is cleared afterwards.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")

                InvoiceFunctions.PrintPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Each ribbon button is enabled from one indexed entry of the permission set. If no
    ''' permissions are returned, the buttons keep their designer state.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBAL As New CLS_PermissionBAL
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak

            If Not FacturakPermissions Is Nothing Then
                bbtnPreview.Enabled = FacturakPermissions(10)
                bbtnEnviar.Enabled = FacturakPermissions(11)
                bbtnDescartar.Enabled = FacturakPermissions(12)
                ViewXMLBarLargeButtonItem.Enabled = FacturakPermissions(13)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Chooses the receipts or comprobantes query from IsRecibonet, stores the result in
    ''' dtPendingToSend, then binds it to the grid.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            If (IsRecibonet) Then
                dtPendingToSend = ComprobanteBAL.GetRecibosPendientesEnvioTableSS
            Else
                dtPendingToSend = ComprobanteBAL.GetComprobantesPendientesEnvioTableSS
            End If

            LoadGridDatasource()

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try
    End Sub
#End Region

#Region "Load Grid"
    ''' <summary>
    ''' Rebuilds the grid binding from dtPendingToSend. The data source is cleared first, so a null
    ''' or empty table leaves the grid unbound.
    ''' </summary>
    Private Sub LoadGridDatasource()
        Try
            GridControl1.DataSource = Nothing
            Application.DoEvents()

            If Not dtPendingToSend Is Nothing AndAlso dtPendingToSend.Rows.Count > 0 Then

                Dim DataView As New DataView(dtPendingToSend)
                ' The "isSent is null" term is needed because a null compared with 1 is not true
                ' in DataView filter syntax. Without it, never-sent rows with a null IsSent would
                ' be hidden. For example, ViewSeries "'A','B'" gives "(isSent<>1 or isSent is
                ' null) and FolioSeries in ('A','B')".
                DataView.RowFilter = "(isSent<>1 or isSent is null)" & IIf(ViewSeries <> "", String.Format(" and FolioSeries in ({0})", ViewSeries), "")
                ' Rows are ordered by series and then by folio number within each series.
                DataView.Sort = "FolioSeries,FolioNumber"
                GridControl1.DataSource = DataView

                Application.DoEvents()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDatasource: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the UUID and stamping-date columns when the configured CFD version is CFDI33. A
    ''' configuration with Id 0 or below, or none at all, leaves the columns visible.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

            If Not GeneralConfigInfo Is Nothing AndAlso GeneralConfigInfo.Id > 0 Then
                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    UUIDGridColumn.Visible = False
                    FechaTimbradoGridColumn.Visible = False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the company, comprobante, operation and type records into one CLS_InformeInfo. Serie
    ''' is used only to look up the series record, and the comprobante probe carries just Id and
    ''' book. On any error it shows the message and returns Nothing.
    ''' </summary>
    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo
        Dim InformeInfo As CLS_InformeInfo = Nothing
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim m_CompaniaBal As New CLS_CompaniaBAL
            Dim m_SerieBAL As New CLS_SerieBAL
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

            Dim CompaniaInfo As CLS_CompaniaInfo
            Dim SerieInfo As CLS_SerieInfo
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim OperacionInfo As CLS_OperacionInfo
            ComprobanteInfo.Id = ComprobanteId
            ComprobanteInfo.ComprobanteBookId = BookId
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
            CompaniaInfo = m_CompaniaBal.GetCompaniaInfo()
            SerieInfo = m_SerieBAL.GetSeriesBySerie(Serie)
            TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
            ' The operation lookup needs the series record, so GetSeriesBySerie must run first.
            OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)

            InformeInfo = New CLS_InformeInfo With {.Compania = CompaniaInfo, .Comprobante = ComprobanteInfo, .Operacion = OperacionInfo, .TipoComprobante = TipoComprobanteInfo}

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try

        Return InformeInfo
    End Function


    ''' <summary>
    ''' Delegates to SendReciboNomina with Nothing for the remaining three arguments. Any exception
    ''' is mapped to 0, which the send loop counts as a failure.
    ''' </summary>
    Public Function SendReciboNominaByRptDefault(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim iResult As Integer = ComprobanteBAL.SendReciboNomina(ComprobanteInfo, Nothing, Nothing, Nothing)

            Return iResult

        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Places the progress control in the middle of the client area. For example, a client height
    ''' of 600 and a control height of 100 give Top = 250. The Double results are converted to
    ''' Integer on assignment.
    ''' </summary>
    Private Sub CenterControls()

        XtraProgressControl1.Top = Me.ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = Me.ClientSize.Width / 2 - XtraProgressControl1.Width / 2

    End Sub


    ''' <summary>
    ''' Sets ApplicationDirectory and TempDirectory on the shared gSystemConfig before writing.
    ''' TempDirectory is built from the current working directory, which may differ from the startup
    ''' path. The file is named "v" plus the lower-cased form name, so this form writes
    ''' vxfec510010.xml.
    ''' </summary>
    Public Function SaveDevexpressLayout(ByVal ParentForm As Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
        gSystemConfig.TempDirectory = Environment.CurrentDirectory + "\eFactTMP\"

        Try
            ' Creates the eFactTMP folder on first use, so SaveLayoutToXml has a folder to write
            ' into.
            If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            Dim m_sFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())

            ' DEVEXPRESS
            gv.SaveLayoutToXml(m_sFileName)

        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDevexpressLayout: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Returns True when a saved layout file existed and was applied, and False when there is none.
    ''' It builds the same file name as SaveDevexpressLayout, so both must keep the same format.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ByVal ParentForm As Form, ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        Try
            Dim m_sFileName As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower())

            If (File.Exists(m_sFileName)) Then
                ' DEVEXPRESS
                gv.RestoreLayoutFromXml(m_sFileName)
                Return True
            End If

            Return False
        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' FieldsOperation is a list of "expression&amp;alias" pairs separated by "|". For example,
    ''' "a.x&amp;Total|b.y&amp;Tax" yields Campos "a.x as Total,b.y as Tax" and adds two grid
    ''' columns bound to Total and Tax.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()
            FieldOperation = GeneralConfigInfo.FieldsOperation

            If FieldOperation <> "" Then
                Dim Fields() As String = FieldOperation.Split("|")
                Dim Campo() As String

                For i As Integer = 0 To Fields.Count - 1
                    Dim Column As New GridColumn
                    Campo = Fields(i).Split("&")
                    ' The IIf adds a comma before every pair except the first.
                    Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), Campo(0), Campo(1))
                    ' The column binds to the alias, so the pending table must contain a column
                    ' with that exact name for values to appear.
                    Column.FieldName = Campo(1)
                    Column.Caption = Campo(1)
                    ' Both the summary and the cell use the currency format with two decimals,
                    ' applied as a custom format.
                    Column.SummaryItem.DisplayFormat = "{0:c2}"
                    Column.DisplayFormat.FormatString = "{0:c2}"
                    Column.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(Column)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
