' Ribbon click handlers for the invoice explorer form. Most of them pass the rows checked in
' TempGridCheckMarksSelection to InvoiceFunctions to copy, export, print or schedule invoices, or
' to show their receipts. The handlers that do this share the bEnableEvents flag as a re-entrancy
' guard: each clears it, shows the wait cursor and a status message, and restores all three in a
' Finally block. The payment process is the longest path. GetOperations turns each checked row
' into an operation, and the handler checks the client, balance and accounting posting of every
' one before it picks a payment generator from the general configuration. FindProjectSinfZalrevik
' resolves a database value for a named project from the deserialized project list.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MOD_Funciones
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraPivotGrid.Customization
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.Satelites.Facturak.IntegratorLayer.Enums
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraGrid.Columns
Imports CHK_NETWinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.Access
Imports DevExpress.XtraTab
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Runtime.InteropServices
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Fac_Net.EntityObjects
Imports LORVAVEX.EVRERA.SessionMgr

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Declaraciones de los Eventos del Explorador de Facturas"
#Region "Ver"
    ''' <summary>
    ''' Muestra el área de filtrado.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FilterBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterBarButtonItem.ItemClick
        Try
            ' ShowFindPanel opens the grid's search box. The message prefix in the Catch is the
            ' text a user will report, and it differs from this handler's name.
            Me.InvoicesGridView.ShowFindPanel()
        Catch ex As Exception

            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub
#End Region
#Region "Operaciones"
    ''' <summary>
    ''' Generar una nueva factura copiando los datos de una factura existente.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CopyOperationBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CopyOperationBarButtonItem.ItemClick
        ' A click that arrives while another guarded operation is running is ignored. The flag is
        ' set back to True only in Finally, so an exception cannot leave the guarded handlers
        ' disabled.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando copiar las prefacturas de las facturas seleccionadas...")

                ' Unlike the export handlers, CopyOperation also receives XtraProgressControl1
                ' along with the checked-row selection.
                Me.InvoiceFunctions.CopyOperation(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Clearing the status text in Finally removes it after both success and failure.
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Follows the same guarded pattern and passes the checked rows to AddAddenda. There is no
    ''' confirmation prompt, so the click acts on the current selection at once.
    ''' </summary>
    Private Sub AddAddendaBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddAddendaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando modificar los datos de la addenda...")

                Me.InvoiceFunctions.AddAddenda(Me.TempGridCheckMarksSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exportar a XML los archivos de las facturas seleccionadas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExportXMLBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportXMLBarButtonItem.ItemClick
        ' Passes the checked rows to ExportXML. An exception raised anywhere in that call ends the
        ' export with a single message box.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el xml de las facturas seleccionadas...")

                Me.InvoiceFunctions.ExportXML(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exportar a PDF los archivos de las facturas seleccionadas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExportPDFBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportPDFBarButtonItem.ItemClick
        ' PDF export uses the same guard, cursor and status-message sequence as the XML export.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando exportar el pdf de las facturas seleccionadas...")

                Me.InvoiceFunctions.ExportPDF(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Imprimir los archivos PDF de las facturas seleccionadas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PrintBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintBarButtonItem.ItemClick
        ' Printing is guarded like the exports, but it is the only handler here that also clears
        ' the checkmarks afterwards.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando imprimir el pdf de las facturas seleccionadas...")

                Me.InvoiceFunctions.PrintPDF(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("PrintBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Because this runs in Finally, the selection is emptied even when printing fails,
                ' and the user must check the rows again to retry.
                TempGridCheckMarksSelection.ClearSelection()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exportar a Word los archivos PDF de las facturas seleccionadas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ExportWordBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportWordBarButtonItem.ItemClick
        ' Word export follows the same guarded sequence and passes only the checked-row selection.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Intentando a Word las facturas seleccionadas...")

                Me.InvoiceFunctions.ExportWord(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportWordBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Envía el comprobante seleccionado a HEB (botón BarButtonItemHEB)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Botón "Mandar a HEB" del ribbon.
    ''' </remarks>
    Private Sub BarButtonItemBRIDATO_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemBRIDATO.ItemClick, BarButtonItemHEB.ItemClick
        ' Handles both BarButtonItemBRIDATO and BarButtonItemHEB. Unlike the other operation
        ' handlers, it runs without the bEnableEvents guard, the wait cursor or a status message.
        Try
            ' Reads only the first checked row; any further selection is ignored.
            If (Me.TempGridCheckMarksSelection.SelectedCount > 0) Then

                ' The checked row must expose num_doc, BookId and FolioSeries columns. CInt throws
                ' on a DBNull value, and that exception lands in the Catch below.
                Dim NumDoc As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc"))
                Dim BookId As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("BookId"))

                Dim Serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("FolioSeries").ToString

                Dim FacturakSvcManager As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim Comprobante As New CLS_ComprobanteInfo
                Comprobante.Id = NumDoc
                Comprobante.ComprobanteBookId = BookId
                Comprobante.FolioSeries = Serie
                ' The comprobante is looked up by Id, book and series. The returned object
                ' replaces the probe object, so SerieId, OperationBookId and OperationId come from
                ' the stored record.
                Comprobante = FacturakSvcManager.GetComprobante(Comprobante)

                Dim Serieinfo As New CLS_SerieInfo

                ' The series is resolved from the loaded comprobante's SerieId, not from the
                ' FolioSeries text read from the grid.
                Serieinfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL().GetSerie(Comprobante.SerieId)

                Dim Operacionlineinfo As New CLS_OperacionInfo
                Dim Operacionbal As New CLS_OperacionBAL

                ' The operation line is found from the series plus the operation book and id
                ' stored on the comprobante.
                Operacionlineinfo = Operacionbal.GetOperacionByComprobante(Serieinfo, Comprobante.OperationBookId, Comprobante.OperationId)

                ' The addenda is matched by receptor RFC, the numeric value of the operation type
                ' as text and the order number. For example, an enum value of 2 becomes "2".
                Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(Operacionlineinfo.Receptor.Rfc, CStr(CInt(Operacionlineinfo.TipoComprobante.TipoOperacion)), Operacionlineinfo.NumeroOrden)
                ' When no addenda matches, the handler returns silently and shows no message.
                If AddendaInfo Is Nothing Then Exit Sub

                Dim bal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL

                Dim dt As New DataTable
                ' Loads the addenda document rows keyed by the addenda book and the operation's id
                ' and book.
                dt = bal.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, Operacionlineinfo.Id, Operacionlineinfo.BookId)

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemBRIDATO_ItemClick: {0}", ex.Message))
        End Try
    End Sub

#End Region
#Region "Sat"
    Private Sub AgendarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgendarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                ' The prompt states how many checked rows the call below will work on.
                If MessageBox.Show(String.Format("¿Confirma que desea agendar las [{0}] facturas seleccionadas?", Me.TempGridCheckMarksSelection.SelectedCount), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' This status message is set only after the user confirms; a No answer skips
                    ' straight to Finally.
                    SetProgramMessage("Calendarizando factura seleccionada...")

                    ' The success box appears only when SendInvoiceToFacturasFijas returns True. A
                    ' False result ends with no feedback beyond the cleared status text.
                    If Me.InvoiceFunctions.SendInvoiceToFacturasFijas(Me.TempGridCheckMarksSelection, Me.XtraProgressControl1) Then
                        MessageBox.Show("Factura agendada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AgendarBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Visualizar un reporte con los datos del acuse de la factura
    ''' y del SAT en caso de estar cancelada.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub VerAcuseBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerAcuseBarButtonItem.ItemClick
        ' Guarded like the others; it uses the Me-qualified form of the same flag and message
        ' calls.
        If bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage("Intentando visualizar el Acuse de la factura...")

                ' ShowAcuse is the only InvoiceFunctions call here that receives this form itself
                ' as an argument.
                Me.InvoiceFunctions.ShowAcuse(Me.TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("VerAcuseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exportar los archivos xml de los Acuses de las facturas seleccionadas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExportarAcuseBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarAcuseBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Intentando exportar el Acuse xml de las facturas seleccionadas...")

                ' ExportAcuseCancelado receives the whole checked-row selection, like the other
                ' exports.
                Me.InvoiceFunctions.ExportAcuseCancelado(Me.TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarAcuseBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Permite revisar en el sat la información de los CFDIs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ValidarVsSATBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidarVsSATBarButtonItem.ItemClick
        Try
            ' Validation is refused with a message when nothing is checked.
            If (Me.TempGridCheckMarksSelection.SelectedCount = 0) Then
                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                Exit Sub
            End If

            If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                Me.ValidateEstatusOnSAT()
            End If
        Catch ex As Exception
            ' Errors here go through MsgBox with the bare exception text and no handler prefix.
            MsgBox(ex.Message.ToString)
        End Try

        ' The search click sits outside the Try, so the grid is refreshed after validation
        ' succeeds or throws. It does not run for an empty selection, because Exit Sub leaves
        ' before reaching it.
        Me.SearchSimpleButton.PerformClick()
    End Sub
#End Region
#Region "Procesos"
    Private Sub PagoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagarFacturaBarButtonItem.ItemClick
        If Not Me.bEnableEvents Then Return
        ' When ProcesoPagosGSMfrm returns True, the alternative payment flow runs instead. This
        ' handler then returns before touching bEnableEvents or the splash screen.
        If ProcesoPagosGSMfrm() Then
            ProcesoPagosGSMfrm_ItemClick()
            Return
        End If

        ' The guard is cleared only after the early exit, so every path that clears it also
        ' reaches the Finally that restores it.
        bEnableEvents = False

        Try

            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If

            SplashScreenManager1.SetWaitFormDescription("Estableciendo la conexión con el sistema contable.")
            ' The general configuration is loaded lazily into the shared gGeneralConfig and reused
            ' by later clicks. The accounting connection string is fetched only while it is still
            ' empty. A missing configuration aborts before any row is read.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            End If
            If gGeneralConfig IsNot Nothing Then
                If String.IsNullOrEmpty(gSinfConnectionString) Then
                    GetSinfConnectionString()
                End If
            Else
                Throw New Exception("No fue posible cargar la configuración general de facturak.")
            End If

            SplashScreenManager1.SetWaitFormDescription("Generando el pago...")
            ' The payment generator shares this form's splash manager and status bar item.
            Dim oCLS_RecepcionPagos As New CLS_RecepcionPagos With {.SplashScreenManager1 = SplashScreenManager1, .ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem}
            ' GetOperations returns operations in checked-row order, so lstFactura(index) and
            ' GetSelectedRow(index) below refer to the same invoice. An empty selection gives an
            ' empty list, and both the loop and the generation step are skipped.
            Dim lstFactura As List(Of CLS_OperacionInfo) = GetOperations()
            ' This variable is passed to the generator as Nothing. The final success message
            ' depends on it being set afterwards.
            Dim oCLS_OperacionInfoPago As CLS_OperacionInfo = Nothing

            'validar todos los rfc de los operaciones
            Dim oCLS_ClienteBAL As New CLS_ClienteBAL()
            ' Every invoice is validated before any payment is generated, so a single failure
            ' throws and aborts the whole batch. For example, with three checked invoices where
            ' the second has a zero balance, no payment is produced.
            For index As Integer = 0 To lstFactura.Count - 1
                Dim oCLS_ClienteInfo As New CLS_ClienteInfo
                Dim ImporteSaldo As Double
                ' An operation with IDCliente 0 is matched to a client by RFC. Exactly one match
                ' is accepted, while zero or several matches fall through to a manual choice.
                If lstFactura(index).IDCliente = 0 Then
                    oCLS_ClienteInfo.Rfc = lstFactura(index).Receptor.Rfc
                    Dim lstCliente As List(Of CLS_ClienteInfo) = oCLS_ClienteBAL.FindBy(oCLS_ClienteInfo)
                    If lstCliente.Count = 1 Then
                        lstFactura(index).IDCliente = lstCliente(0).Id
                    Else
                        ' The wait form is closed while the user answers the message and the
                        ' picker, and reopened after a valid choice.
                        If SplashScreenManager1.IsSplashFormVisible Then
                            Me.SplashScreenManager1.CloseWaitForm()
                        End If

                        MessageBox.Show($"Los datos del cliente '{lstFactura(index).Receptor.Rfc}, {lstFactura(index).Receptor.RazonSocial}' han cambiado, seleccionar el cliente nuevamente para relacionar con el pago", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' The picker lists the client catalog and returns the chosen row. A
                        ' Nothing result aborts the payment with an error.
                        Dim ClienteBookRow As Object = PROCNASA.Funciones.ayudaF4x_(oCLS_ClienteBAL.GetCatalogoDeClientes, "", "Clientes", "NUM_DOC", "ID", "RFC", "RFC", "RazonSocial", "Razón Social", "NombreComercial", "Nombre Comercial")
                        If ClienteBookRow IsNot Nothing Then
                            ' The chosen client's trimmed RFC must equal the invoice's RFC. A
                            ' different client throws instead of being linked to the invoice.
                            If ClienteBookRow("RFC").ToString.Trim <> lstFactura(index).Receptor.Rfc Then
                                Throw New Exception($"EL RFC requerido es '{lstFactura(index).Receptor.Rfc}', ya que es el que esta relacionado a la factura")
                            End If
                            lstFactura(index).IDCliente = CInt(ClienteBookRow("NUM_DOC"))
                        Else
                            Throw New Exception("Es requerido seleccionar el cliente para poder generar el pago")
                        End If
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                    End If
                End If
                ' The client record is reloaded by RFC and id, including a freshly picked client,
                ' and it must have an accounting account key because the balance lookup is keyed
                ' by that account.
                oCLS_ClienteInfo = oCLS_ClienteBAL.GetClienteByRfcNum_Doc(lstFactura(index).Receptor.Rfc, CStr(lstFactura(index).IDCliente))
                If oCLS_ClienteInfo Is Nothing OrElse String.IsNullOrEmpty(oCLS_ClienteInfo.CveCtaContable) Then
                    Throw New Exception($"El cliente con rfc [{lstFactura(index).Receptor.Rfc}] no tiene configurada una cuenta contable.")
                End If
                Dim oCLS_PolizaBAL As New CLS_PolizaBAL With {.ConnectionString = gSinfConnectionString}
                ' The outstanding balance is read through gSinfConnectionString, using the client
                ' account and the invoice's folio series and number.
                ImporteSaldo = Convert.ToDouble(oCLS_PolizaBAL.GetSaldoFactura(oCLS_ClienteInfo.CveCtaContable, lstFactura(index).FolioSerie, lstFactura(index).FolioNumber))
                ' An invoice whose cxcFolioPoliza is empty or "0" counts as not posted and stops
                ' the batch. This check comes after the balance query, so that query still runs
                ' for unposted invoices.
                If String.IsNullOrEmpty(lstFactura(index).cxcFolioPoliza) OrElse lstFactura(index).cxcFolioPoliza = "0" Then
                    Throw New Exception($"La factura [{lstFactura(index).FolioNumber}] no está contabilizada. Favor de contabilizar primero la factura.")
                End If
                ' A balance of zero or less means the invoice is fully paid. A balance of 0.00
                ' throws, while 0.01 passes.
                If ImporteSaldo <= 0 Then
                    Throw New Exception("se selecciono al menos una factura pagada en su totalidad")
                End If
                ' A non-empty Email cell in the grid row overrides the receptor email loaded with
                ' the operation. An empty cell keeps the stored one.
                If TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)("Email").ToString <> "" Then
                    lstFactura(index).Receptor.Email = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)("Email").ToString
                End If
                ' The receptor's tax regime is taken from the client record, replacing whatever
                ' value the operation carried.
                lstFactura(index).Receptor.RegimenFiscalReceptor = oCLS_ClienteInfo.RegimenFiscalReceptor
            Next

            If lstFactura IsNot Nothing AndAlso lstFactura.Count > 0 Then
                Dim lResult As Boolean = False
                ' TipoPagoClientes chooses the generator. Complemento and any unlisted value both
                ' use GenerarPago, the only call that receives SeEnviaAlGenerar. The OASIS and
                ' hotel variants take fewer arguments.
                Select Case gGeneralConfig.TipoPagoClientes
                    Case CLS_GeneralConfigInfo.eTipoClientePago.Complemento
                        lResult = oCLS_RecepcionPagos.GenerarPago(lstFactura, oCLS_OperacionInfoPago, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                    Case CLS_GeneralConfigInfo.eTipoClientePago.ComplementoOASIS
                        lResult = oCLS_RecepcionPagos.GenerarPagoOASIS(lstFactura, oCLS_OperacionInfoPago, False, 0)
                    Case CLS_GeneralConfigInfo.eTipoClientePago.ComplementoHotelGenerico
                        lResult = oCLS_RecepcionPagos.GenerarPagoHotelGenerico(lstFactura, oCLS_OperacionInfoPago, False, 0, False)
                    Case Else
                        lResult = oCLS_RecepcionPagos.GenerarPago(lstFactura, oCLS_OperacionInfoPago, False, 0, gGeneralConfig.SeEnviaAlGenerar, "")
                End Select
                If lResult Then
                    ' The guard is reopened before the search button is clicked; otherwise the
                    ' flag would still be False during that refresh.
                    bEnableEvents = True
                    Me.SearchSimpleButton.PerformClick()
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    Dim pagos As String = ""
                    ' The confirmation showing the poliza and payment folios appears only when
                    ' oCLS_OperacionInfoPago has been set. Otherwise a successful run ends after
                    ' the refresh with no message.
                    If oCLS_OperacionInfoPago IsNot Nothing Then
                        pagos = $" y el comprobante [{oCLS_OperacionInfoPago.FolioSerie}-{oCLS_OperacionInfoPago.FolioNumber}]"
                        MessageBox.Show($"Pago generado correctamente con la poliza [{oCLS_OperacionInfoPago.cxcFolioPoliza}]{pagos}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Validation failures from the loop are thrown as exceptions with user-facing text,
            ' and this box is how they reach the user.
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            ' The wait form is closed on every path, including exceptions thrown while it is
            ' visible.
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
    ''' <summary>
    ''' Builds one operation per checked row by chaining grid row, series, comprobante and
    ''' operation. It opens the wait form if needed but leaves it open for the caller to close.
    ''' </summary>
    Private Function GetOperations() As List(Of CLS_OperacionInfo)
        Dim FacturakSerieManager As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim FacturakSvcManager As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim Operacionbal As New CLS_OperacionBAL()
        Dim lstOperacines As New List(Of CLS_OperacionInfo)

        Dim Serieinfo As CLS_SerieInfo
        Dim Comprobante As CLS_ComprobanteInfo
        If SplashScreenManager1.IsSplashFormVisible = False Then
            SplashScreenManager1.ShowWaitForm()
        End If

        SplashScreenManager1.SetWaitFormDescription("Cargando la información de la prefactura...")

        For index As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
            Dim NumDoc As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)("num_doc"))
            Dim BookId As Integer = CInt(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)("BookId"))

            Dim Serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(index), System.Data.DataRowView)("FolioSeries").ToString

            Serieinfo = New CLS_SerieInfo
            Comprobante = New CLS_ComprobanteInfo
            ' The series is looked up here by the FolioSeries text from the grid, whereas
            ' BarButtonItemBRIDATO_ItemClick resolves it from the comprobante's SerieId.
            Serieinfo = FacturakSerieManager.GetSeriesBySerie(Serie)
            Comprobante.Id = NumDoc
            Comprobante.ComprobanteBookId = BookId
            ' Here the comprobante is found by Id and book only; FolioSeries is not set on the
            ' probe object.
            Comprobante = FacturakSvcManager.GetComprobante(Comprobante)

            ' Operations are added in selection order, and the payment loop relies on that order
            ' for index alignment.
            lstOperacines.Add(Operacionbal.GetOperacionByComprobante(Serieinfo, Comprobante.OperationBookId, Comprobante.OperationId))
        Next
        Return lstOperacines
    End Function

    ''' <summary>
    ''' Returns a connection value for "Sinf" or "Zalrevik" from the deserialized project list; any
    ''' other name, an empty list or any error gives Nothing.
    ''' </summary>
    Public Function FindProjectSinfZalrevik(Proyecto As String) As String
        ' The result stays Nothing unless a project matches. Any exception is swallowed, so
        ' callers see only Nothing.
        Dim strProjectDatabaseConnection As String = Nothing
        Try
            Dim oCLS_ProjectBAL As New CLS_Project()
            Dim lstCLS_ProjectInfo As List(Of CLS_ProjectInfo) = oCLS_ProjectBAL.DeserializeProjects()
            If lstCLS_ProjectInfo IsNot Nothing AndAlso lstCLS_ProjectInfo.Count > 0 Then
                Select Case Proyecto
                    Case "Sinf"
                        ' The loop does not stop at a match, so if several projects share the id,
                        ' the last one wins.
                        For Each oProyecto As CLS_ProjectInfo In lstCLS_ProjectInfo
                            ' When IdSINFProject is 0, the match falls back to CONFIG.ProjectCode.
                            ' For example, with ProjectCode "7", the project with Id 7 is chosen.
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If oProyecto.Id = CDbl(CONFIG.ProjectCode) Then
                                    ' For "Sinf" only the database name is returned, while
                                    ' "Zalrevik" returns a full SQL connection string built from
                                    ' server, user, password and database.
                                    strProjectDatabaseConnection = oProyecto.EbookDatabase
                                End If
                            ElseIf oProyecto.Id = gGeneralConfig.IdSINFProject Then
                                strProjectDatabaseConnection = oProyecto.EbookDatabase
                            End If
                        Next
                    Case "Zalrevik"
                        For Each oProyecto As CLS_ProjectInfo In lstCLS_ProjectInfo
                            ' Same fallback as for Sinf, based on IdZalrevikProject.
                            If gGeneralConfig.IdZalrevikProject = 0 Then
                                If oProyecto.Id = CDbl(CONFIG.ProjectCode) Then
                                    strProjectDatabaseConnection = SqlHelper.BuildSQLConnectionString(oProyecto.EbookServer, oProyecto.EbookUser, oProyecto.EbookPassword, oProyecto.EbookDatabase)
                                End If
                            ElseIf oProyecto.Id = gGeneralConfig.IdZalrevikProject Then
                                strProjectDatabaseConnection = SqlHelper.BuildSQLConnectionString(oProyecto.EbookServer, oProyecto.EbookUser, oProyecto.EbookPassword, oProyecto.EbookDatabase)
                            End If
                        Next
                End Select

            End If
        Catch ex As Exception
        End Try
        Return strProjectDatabaseConnection
    End Function
#End Region

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ' Opens the grid's print preview directly, without the guard or error handling used by the
        ' other handlers.
        Me.InvoicesGridView.ShowPrintPreview()
    End Sub
#End Region

End Class
