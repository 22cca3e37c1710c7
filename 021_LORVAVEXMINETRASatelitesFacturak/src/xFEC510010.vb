' Lists invoices and payroll receipts that are still pending delivery, and lets the user preview,
' e-mail, mark as sent, inspect the XML of, attach an addenda to, or print the rows ticked with
' checkmarks. The pending rows are read once into a DataTable and shown through a DataView that
' hides sent rows and sorts by series and folio. Each action reloads the full document through
' CLS_ComprobanteBAL, using the num_doc, BookId and FolioSeries of a ticked row. Sending and
' discarding write IsSent = 1 back into those shared table rows and then rebuild the view, so
' handled rows drop out of the grid. The grid layout is restored from an XML file on load and
' saved on close.
Imports System.IO
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraBars

Public Class xFEC510010


    ''' <summary>
    ''' Checkbox selection over GridView1. Every action reads its work list from it and clears it in
    ''' a Finally block, so a ticked row never carries over to the next action.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Filled once by InitData. LoadGridDatasource only re-filters this table and never re-queries
    ''' it, so IsSent edits made in memory decide what stays visible.
    ''' </summary>
    Private dtPendingToSend As DataTable
    Private FacturakPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Created at the end of Load. Only the print handler uses it.
    ''' </summary>
    Private InvoiceFunctions As CLS_Invoices
    Public Property ViewOperation As String
    ''' <summary>
    ''' Inserted verbatim inside an SQL-style IN (...) of the row filter, so it must already be a
    ''' comma list of quoted values, e.g. 'A','B'.
    ''' </summary>
    Public Property ViewSeries As String
    Public Property FieldOperation As String
    ''' <summary>
    ''' Read by InitData during Load, so it must be set before the form is shown. It chooses between
    ''' receipt data and invoice data.
    ''' </summary>
    Public Property IsRecibonet As Boolean
    ''' <summary>
    ''' Accumulates "expr as alias" pairs built by VerifyExtraColumnsOfOperation, joined with
    ''' commas.
    ''' </summary>
    Dim Campos As String = ""

#Region "Form Events"
    ''' <summary>
    ''' The order matters. Extra columns are added before the layout restore so the saved layout can
    ''' apply to them. The selection helper is attached only after the grid has its data source.
    ''' </summary>
    Private Sub xFEC510010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadUserPermissions()
        VerifyExtraColumnsOfOperation()
        InitData()
        SetCFDVersionColumns()
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)

        XtraProgressControl1.Visible = False
        GridView1.ShowFindPanel()
        CenterControls()
        FormNameBarStaticItem.Caption = Me.Name
        RestoreDevexpressLayout(Me, GridView1)
        InvoiceFunctions = New CLS_Invoices()
    End Sub
    Private Sub xFEC510010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveDevexpressLayout(Me, GridView1)
    End Sub
    ''' <summary>
    ''' Keeps the progress control centred when the window changes size.
    ''' </summary>
    Private Sub xFEC510010_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        CenterControls()
    End Sub
#End Region

    ''' <summary>
    ''' Previews one ticked document. Payroll receipts go to the "ReciboNomina" report; other
    ''' document types go to the preview selector only when their type defines a ReportType.
    ''' </summary>
    Private Sub bbtnPreview_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPreview.ItemClick
        Try
            ' Zero or several ticked rows end the action early. The Finally block still clears the
            ' selection.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            End If
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim ComprobanteId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc"))
                Dim BookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("BookId"))
                Dim Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("FolioSeries").ToString
                Dim mgrComprobante = New CLS_ComprobanteBAL
                Dim ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId, .FolioSeries = Serie}
                ComprobanteInfo = mgrComprobante.GetComprobante(ComprobanteInfo)
                ' Saves the document again only when values are reported missing. See
                ' FaltanValoresEnComprobante.
                If FaltanValoresEnComprobante(ComprobanteInfo) Then
                    mgrComprobante.Save(ComprobanteInfo, Date.MinValue)
                End If

                Dim typeInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType)
                ' AndAlso binds tighter than OrElse. The test therefore reads as (type found
                ' AndAlso description is "RECIBOS DE NOMINA") OrElse (document loaded AndAlso its
                ' operation is Nomina).
                If Not typeInfo Is Nothing AndAlso typeInfo.Descripcion = "RECIBOS DE NOMINA" OrElse Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.OperationType = TipoOperacion.Nomina Then
                    Dim RptDefault = New CLS_ReportBAL().GetReport("ReciboNomina")
                    If RptDefault Is Nothing Then Throw New Exception("No se ha encontrado el reporte.")
                    Dim Params As New ArrayList
                    Dim CustomerScheme As String = String.Empty
                    ' The report receives the document id as text, the book id, and 0.
                    Params.Add(ComprobanteId.ToString()) : Params.Add(BookId) : Params.Add(0)
                    Dim QRCodeBal = New CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                    ' The QR code is stored before the report runs so the report can use it, and
                    ' it is removed afterwards. A failure while deleting it is ignored, so the
                    ' preview still counts as done.
                    QRCodeBal.BuildAndInsertQRCode(ComprobanteInfo)
                    Dim WinFormsPresentationReport = New CLS_Report
                    WinFormsPresentationReport.PerformReport(RptDefault.Id, Params, 0)
                    Try
                        QRCodeBal.DeleteQRCode(ComprobanteInfo)
                    Catch exQRCode As Exception
                    End Try
                Else
                    If Not typeInfo Is Nothing AndAlso Not String.IsNullOrEmpty(typeInfo.ReportType) Then
                        CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, 0)
                    End If

                End If
            Else
                MessageBox.Show("Debe seleccionar una factura para visualizar.")
            End If

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        Finally
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a loaded document needs saving before use. As written it yields False for
    ''' any argument, so both callers skip their Save step.
    ''' </summary>
    Private Function FaltanValoresEnComprobante(ByRef m_ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        FaltanValoresEnComprobante = False
    End Function
    ''' <summary>
    ''' Sends every ticked document and marks each success in the grid. A row counts as a success
    ''' only when its send step returns a positive status or the special-customer sender returns
    ''' True.
    ''' </summary>
    Private Sub bbtnEnviar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEnviar.ItemClick
        Dim SendStatus As Integer
        Try
            Me.Focus()
            ' Commits any pending cell edit before the selected rows are read.
            GridView1.UpdateCurrentRow()

            Dim ComprobanteId As Integer, BookId As Integer, Serie As String, EMail As String
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Dim errorsProcessingDocuments As Boolean

            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                If MessageBox.Show(String.Format("¿Desea enviar la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    ' Takes a snapshot of the ticked rows first. Setting IsSent = 1 takes a row
                    ' out of the filtered view, and the snapshot keeps later iterations working on
                    ' the rows that were chosen at the start.
                    Dim SelectedRows(TempGridCheckMarksSelection.SelectedCount - 1) As DataRowView
                    For SelectedIndex As Integer = 0 To SelectedRows.Length - 1
                        SelectedRows(SelectedIndex) = TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), DataRowView)
                    Next
                    ' Pumps messages so the progress control paints before the long loop starts.
                    ' The same call after each row keeps the window responsive.
                    Application.DoEvents()
                    For SelectedIndex As Integer = 0 To SelectedRows.Length - 1
                        ComprobanteId = CInt(SelectedRows(SelectedIndex)("num_doc"))
                        BookId = CInt(SelectedRows(SelectedIndex)("BookId"))
                        Serie = SelectedRows(SelectedIndex)("FolioSeries").ToString
                        EMail = SelectedRows(SelectedIndex)("Email").ToString
                        ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId, .FolioSeries = Serie}
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)


                        ' A document with an addenda type code takes the special-customer path,
                        ' and the e-mail address from the grid is not applied to it.
                        Dim AddendaTypeCode As String = New CLS_AddendaTypeBAL().GetAddendaTypeCode(ComprobanteInfo)
                        'Validación de envío a clientes especiales
                        If Not String.IsNullOrEmpty(AddendaTypeCode) Then
                            Dim SpecialCustomerSend = CLS_SpecialCustomerSender.PerformSpecialCustomerAddendaSenderForm(AddendaTypeCode, ComprobanteInfo)
                            errorsProcessingDocuments = errorsProcessingDocuments OrElse Not SpecialCustomerSend
                            If SpecialCustomerSend Then
                                SelectedRows(SelectedIndex)("IsSent") = 1
                            End If
                        Else

                            ComprobanteInfo.Email = EMail
                            ' Reset for each row. A document that matches neither branch below
                            ' keeps status 0 and is counted as an error.
                            SendStatus = 0

                            Dim TipoDeComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType)
                            ' Same precedence as in preview: the description check OrElse the
                            ' Nomina operation check.
                            If Not TipoDeComprobante Is Nothing AndAlso TipoDeComprobante.Descripcion = "RECIBOS DE NOMINA" OrElse Not ComprobanteInfo Is Nothing AndAlso ComprobanteInfo.OperationType = TipoOperacion.Nomina Then
                                If FaltanValoresEnComprobante(ComprobanteInfo) Then
                                    ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                                End If
                                ' Receipts are sent through SendReciboNominaByRptDefault, which
                                ' turns any exception into status 0.
                                SendStatus = SendReciboNominaByRptDefault(ComprobanteInfo)
                            ElseIf Not TipoDeComprobante Is Nothing AndAlso Not String.IsNullOrEmpty(TipoDeComprobante.ReportType) Then
                                Dim mgrInvoice = New CLS_Invoices
                                SendStatus = mgrInvoice.SendByMailSelector(ComprobanteInfo)
                                ' A zero status stores the document with IsSent = False.
                                If SendStatus = 0 Then
                                    ComprobanteInfo.IsSent = False
                                    ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                                End If
                            End If

                            ' Becomes True once and stays True. For example, three rows with
                            ' statuses 1, 0, 2 end with the error message, yet rows one and three
                            ' are still marked as sent.
                            errorsProcessingDocuments = (errorsProcessingDocuments) OrElse Not (SendStatus > 0)

                            If SendStatus > 0 Then
                                SelectedRows(SelectedIndex)("IsSent") = 1
                            End If
                        End If
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next
                    XtraProgressControl1.Visible = False
                    ' Rebuilds the view over the same table, so rows marked IsSent = 1 above
                    ' disappear.
                    LoadGridDatasource()
                    If Not errorsProcessingDocuments Then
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
            GridControl1.RefreshDataSource()
        End Try
    End Sub

    ''' <summary>
    ''' Marks the ticked documents as sent without sending anything, applying the grid e-mail to
    ''' each first. A row is flagged in the grid only when SetStatusEnvio reports more than 0.
    ''' </summary>
    Private Sub bbtnDescartar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnDescartar.ItemClick
        Try
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim ComprobanteId As Integer, BookId As Integer, Serie As String, EMail As String
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                If MessageBox.Show(String.Format("¿Desea marcar como enviadas la(s) [{0}] factura(s) seleccionada(s)?", TempGridCheckMarksSelection.SelectedCount), "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                    ' This loop reads each row through the selection helper on every iteration
                    ' instead of from a snapshot as the send loop does.
                    For SelectedIndex As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ComprobanteId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), DataRowView)("num_doc"))
                        BookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), DataRowView)("BookId"))
                        Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), DataRowView)("FolioSeries").ToString
                        ' A DBNull e-mail becomes an empty string. IIf evaluates both branches,
                        ' and the value branch reads the same cell again.
                        EMail = IIf(IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), System.Data.DataRowView)("Email")), "", TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), System.Data.DataRowView)("Email"))
                        Dim ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId, .FolioSeries = Serie}
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
                        ComprobanteInfo.Email = EMail
                        ComprobanteInfo.IsSent = True
                        If ComprobanteBAL.SetStatusEnvio(ComprobanteInfo) > 0 Then
                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(SelectedIndex), DataRowView)("IsSent") = 1
                        End If

                        XtraProgressControl1.PerformStep()
                        System.Windows.Forms.Application.DoEvents()
                    Next
                    XtraProgressControl1.Visible = False
                    ' Re-filters the table so the discarded rows drop out of the grid.
                    LoadGridDatasource()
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
        ' Receives the whole grid control rather than the checkmark selection.
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    ''' <summary>
    ''' Opens the XML view modally for exactly one ticked document. The same zero-or-many checks as
    ''' preview apply.
    ''' </summary>
    Private Sub ViewXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewXMLBarLargeButtonItem.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Return
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Return
            End If
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim ComprobanteId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc"))
                Dim BookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("BookId"))
                Dim Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("FolioSeries").ToString
                Dim mgrComprobante = New CLS_ComprobanteBAL
                Dim ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId, .FolioSeries = Serie}
                ComprobanteInfo = mgrComprobante.GetComprobante(ComprobanteInfo)
                ' The form receives the fully loaded document, not the grid row.
                Dim XmlViewerForm = New xFEC750010(ComprobanteInfo)
                XmlViewerForm.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        ' bEnableEvents works as a re-entry guard. It is cleared for the whole handler, so a
        ' second click while this one runs does nothing. Finally restores it even on the early
        ' Return paths.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para editar su addenda.")
                    Return
                ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Factura para editar,{0}Debe seleccionar únicamente una factura a editar.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Return
                End If
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim ComprobanteId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc"))
                    Dim BookId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("BookId"))
                    Dim Serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("FolioSeries").ToString
                    Dim mgrComprobante = New CLS_ComprobanteBAL
                    Dim ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId, .FolioSeries = Serie}
                    ComprobanteInfo = mgrComprobante.GetComprobante(ComprobanteInfo)
                    ' The success message appears only when VerifyAddenda returns True. Declining
                    ' or failing shows nothing.
                    If CLS_Addenda.VerifyAddenda(ComprobanteInfo) Then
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
        ' Same re-entry guard as the addenda handler. It also shows a status message while
        ' PrintPDF works through the ticked rows.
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
#Region "Custom Functions"
    ''' <summary>
    ''' Enables each action button from the user's permission set, indexed by enum. When no set is
    ''' returned, or the lookup throws, the buttons keep their designer state. Note that the send
    ''' button is tied to MarkAsSendPendingDocuments.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim mgrPermission = New CLS_PermissionBAL
            FacturakPermissions = mgrPermission.GetUserPermissionsOverFacturak()
            If Not FacturakPermissions Is Nothing Then
                bbtnPreview.Enabled = FacturakPermissions(CLS_PermissionBAL.PermissionsEnum.ViewPreviewSendings)
                bbtnEnviar.Enabled = FacturakPermissions(CLS_PermissionBAL.PermissionsEnum.MarkAsSendPendingDocuments)
                bbtnDescartar.Enabled = FacturakPermissions(CLS_PermissionBAL.PermissionsEnum.DescartSendPendingDocuments)
                ViewXMLBarLargeButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.PermissionsEnum.ViewXMLPendingDocuments)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(CLS_PermissionBAL.PermissionsEnum.EditAddenda)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the receipt query or the invoice query from IsRecibonet, then binds the result.
    ''' </summary>
    Private Sub InitData()
        Try
            Dim ComprobanteBAL = New CLS_ComprobanteBAL
            If IsRecibonet Then
                dtPendingToSend = ComprobanteBAL.GetRecibosPendientesEnvioTableSS()
            Else
                dtPendingToSend = ComprobanteBAL.GetComprobantesPendientesEnvioTableSS()
            End If
            LoadGridDatasource()

        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try
    End Sub
    Private Sub LoadGridDatasource()
        Try
            ' Clearing the source first means an empty or missing table leaves the grid with no
            ' data source at all.
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            If Not dtPendingToSend Is Nothing AndAlso dtPendingToSend.Rows.Count > 0 Then
                Dim dv = New DataView(dtPendingToSend)
                ' Example: with ViewSeries = "'A','B'" the filter becomes (isSent<>1 or isSent is
                ' null) and FolioSeries in ('A','B'). When ViewSeries was never set, Nothing
                ' compares equal to "" in Visual Basic, so only the IsSent clause is used.
                dv.RowFilter = "(isSent<>1 or isSent is null)" & IIf(ViewSeries <> "", String.Format(" and FolioSeries in ({0})", ViewSeries), "")
                dv.Sort = "FolioSeries,FolioNumber"
                GridControl1.DataSource = dv
                Application.DoEvents()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDatasource: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Hides the UUID and stamp-date columns for CFDI 3.2. This applies only when a saved
    ''' configuration with Id &gt; 0 exists.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try
            Dim graInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            If Not graInfo Is Nothing AndAlso graInfo.Id > 0 AndAlso graInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                UUIDGridColumn.Visible = False
                FechaTimbradoGridColumn.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Loads a document by id and book, then gathers the company, series, document type and
    ''' operation into one CLS_InformeInfo. The operation is resolved through the series record. Any
    ''' failure shows a message and returns Nothing.
    ''' </summary>
    Private Function SetDataSourceToReport(ComprobanteId As Integer, BookId As Integer, Serie As String) As CLS_InformeInfo
        SetDataSourceToReport = Nothing
        Try
            Dim mgrComprobante = New CLS_ComprobanteBAL
            Dim mgrOperacion As New CLS_OperacionBAL
            Dim mgrCompania As New CLS_CompaniaBAL
            Dim mgrSerie As New CLS_SerieBAL
            Dim mgrTipoComprobante As New CLS_TipoComprobanteBAL
            Dim ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = ComprobanteId, .ComprobanteBookId = BookId}
            ComprobanteInfo = mgrComprobante.GetComprobante(ComprobanteInfo)
            Dim CompaniaInfo = mgrCompania.GetCompaniaInfo
            Dim serieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo, TipoComprobanteInfo As CLS_TipoComprobanteInfo
            serieInfo = mgrSerie.GetSeriesBySerie(Serie)
            TipoComprobanteInfo = mgrTipoComprobante.GetTipoComprobante(ComprobanteInfo.OperationType)
            OperacionInfo = mgrOperacion.GetOperacion(serieInfo, ComprobanteInfo.OperationId)
            SetDataSourceToReport = New CLS_InformeInfo With {.Compania = CompaniaInfo, .Comprobante = ComprobanteInfo, .Operacion = OperacionInfo, .TipoComprobante = TipoComprobanteInfo}
        Catch ex As Exception
            MessageBox.Show(If(ex.Message, ""))
        End Try
    End Function
    ''' <summary>
    ''' Wraps SendReciboNomina so that an exception becomes status 0. The send loop then counts it
    ''' as an error without aborting the remaining rows.
    ''' </summary>
    Public Function SendReciboNominaByRptDefault(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Return New CLS_ComprobanteBAL().SendReciboNomina(ComprobanteInfo, Nothing, Nothing, Nothing)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The divisions produce Doubles that are rounded when assigned to integer positions. Example:
    ''' client height 401 and control height 50 give 200.5 - 25 = 175.5, which rounds to Top = 176.
    ''' </summary>
    Private Sub CenterControls()
        XtraProgressControl1.Top = (Me.ClientSize.Height / 2) - (XtraProgressControl1.Height / 2)
        XtraProgressControl1.Left = (Me.ClientSize.Width / 2) - (XtraProgressControl1.Width / 2)
    End Sub

    ''' <summary>
    ''' Sets the global application and temp directories, creates the temp directory when needed,
    ''' and writes the grid layout as v plus the lower-case form name plus .xml, e.g.
    ''' vxfec510010.xml. The return value is left False in every case.
    ''' </summary>
    Public Function SaveDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
        gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"
        SaveDevexpressLayout = False
        Try
            If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If
            Dim filename As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
            gv.SaveLayoutToXml(filename)
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveDevexpressLayout: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Reads gSystemConfig.TempDirectory as it already stands. This form sets that value only in
    ''' SaveDevexpressLayout, which runs at closing. Returns True only when a layout file existed
    ''' and was applied. An exception shows a message and leaves False.
    ''' </summary>
    Public Function RestoreDevexpressLayout(ParentForm As Form, gv As GridView) As Boolean
        RestoreDevexpressLayout = False
        Try
            Dim filename As String = String.Format("{0}\v{1}.xml", gSystemConfig.TempDirectory, ParentForm.Name.ToLower)
            If File.Exists(filename) Then
                gv.RestoreLayoutFromXml(filename)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("RestoreDevexpressLayout" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads a "|"-separated list of "expr&amp;alias" entries from the general configuration.
    ''' Example: "colA&amp;Amount|colB&amp;Tax" yields Campos = "colA as Amount,colB as Tax" plus
    ''' two currency-formatted columns named Amount and Tax. Any exception is swallowed: an entry
    ''' without "&amp;" stops the loop, and the columns added before it remain.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            Dim m_Buff_ContributyMetadataInfo As CLS_GeneralConfigInfo
            m_Buff_ContributyMetadataInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            FieldOperation = m_Buff_ContributyMetadataInfo.FieldsOperation
            If FieldOperation <> "" Then

                ' Splits on the character "|". An empty FieldsOperation skips the whole step.
                Dim ArrayCampos As String() = FieldOperation.Split("|")

                For index = 0 To ArrayCampos.Count - 1
                    Dim column As DevExpress.XtraGrid.Columns.GridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
                    Dim valor As String() = ArrayCampos(index).Split("&")
                    Campos += String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), valor(0), valor(1))
                    column.FieldName = valor(1)
                    column.Caption = valor(1)
                    ' Both the summary and the cell display use currency format with two decimals,
                    ' e.g. 1234.5 is shown as a currency amount ending in .50.
                    column.SummaryItem.DisplayFormat = "{0:c2}"
                    column.DisplayFormat.FormatString = "{0:c2}"
                    column.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(column)
                Next
            End If


        Catch ex As Exception

        End Try
    End Sub

#End Region


End Class
