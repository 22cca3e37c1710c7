' Lists pending prepayment rows from GetPrepagosXEmitir in a check-mark grid and runs ribbon
' actions on the checked rows. Each action reads Num_Doc and FolioSeries from a selected
' DataRowView, resolves the series to a BookId through CLS_SerieBAL, and passes that book and
' document number to the business layer. Eliminar deletes the records, Timbrar builds and saves a
' comprobante and posts the payment, Modificar opens an xFEC1120010 editor, and Visualizar builds
' a preview comprobante. The shared selection helper exists only after Load, and the batch actions
' clear it and reload the grid when they finish.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.WinForms.Forms
Imports LORVAVEX.MINETRA.CoreFoundation
Public Class xFEC1140010
    ''' <summary>
    ''' Check-mark selection helper bound to GridViewPrepagos; every handler reads SelectedCount and
    ''' GetSelectedRow from it, and it stays Nothing until the Load handler creates it.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection

    Private Sub xFEC1140010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid gets its data source before the selection helper is attached to its view.
        LoadPre_Pagos()
        TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridViewPrepagos)
        Me.FormNameBarStaticItem.Caption = Me.Name
    End Sub

    Private Sub BarButtonItemEliminar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemEliminar.ItemClick
        Try
            ' With no checked rows the handler returns without any message.
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim result = MessageBox.Show("Desea eliminar los PrePagos Seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                ' 6 is the numeric value of DialogResult.Yes; any other answer leaves the records
                ' untouched.
                If result = 6 Then

                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()

                    XtraProgressControl1.Reset()
                    ' MaxValue equals the number of checked rows, so one PerformStep per row fills
                    ' the bar exactly.
                    Me.XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount

                    Dim ReceptorPagosBO As New CLS_RecepcionPagosBAL

                    ' Lets the progress control paint before the loop starts running on the UI
                    ' thread.
                    Application.DoEvents()

                    ' An exception on any row jumps to the outer Catch, so earlier rows stay
                    ' deleted, later rows are skipped, and the progress control stays visible
                    ' without the selection being cleared.
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' Num_Doc is read as Double and converted with CInt for every business
                        ' call; if the row is not a DataRowView, TryCast yields Nothing and the
                        ' indexer throws.
                        Dim IdPrepagoComplemento As System.Double = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                        Dim Serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                        Dim SerieBO As New BusinessLayer.CLS_SerieBAL
                        ' A series lookup runs for each row because the checked rows can belong to
                        ' different series and therefore different books.
                        Dim SerieInfo As CLS_SerieInfo = SerieBO.GetSeriesBySerie(Serie)

                        Dim OperacionBO As New CLS_OperacionBAL
                        ' The operation is deleted first, then the payment records for the same
                        ' book and document number.
                        OperacionBO.Delete(SerieInfo.BookId, CInt(IdPrepagoComplemento))
                        ReceptorPagosBO.DeletePagosPagoPrepago(SerieInfo.BookId, CInt(IdPrepagoComplemento))

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    XtraProgressControl1.Visible = False
                    ' Selection is cleared before the grid is refilled so the helper holds no
                    ' checks from the old data source.
                    TempGridCheckMarksSelection.ClearSelection()
                    LoadPre_Pagos()
                End If
            End If
        Catch ex As Exception
            ' The full exception text, stack included, is shown.
            MessageBox.Show(ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' For each checked row, loads the prepayment operation and its payment complements, creates
    ''' and saves a comprobante, links the first complement to it, posts its policy folio, and then
    ''' optionally mails, prints or archives the payment.
    ''' </summary>
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim result = MessageBox.Show("Desea Timbrar los PrePagos Seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If result = 6 Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()

                    XtraProgressControl1.Reset()
                    Me.XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount

                    ' Each row has its own Try, so a failure shows that row's message and the loop
                    ' continues with the next row and still steps the progress bar.
                    For iSelectedCount As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        Try
                            Dim PrepagoRow As New CLS_OperacionBAL
                            Dim OperacionDAO As New CLS_OperacionDAO
                            Dim OperacionPrepago As New CLS_OperacionInfo
                            Dim ReceptorPagoBO As New CLS_RecepcionPagosBAL
                            Dim ComplementoPago As New CLS_Pago
                            Dim ComprobanteBO As New CLS_ComprobanteBAL
                            Dim EmailPrepago As String = String.Empty
                            Dim CfdiPrepago As New CLS_RecepcionPagos


                            Dim ListaOperaciones As New List(Of CLS_Pago)

                            Dim IdPrepagoComplemento As System.Double = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iSelectedCount), System.Data.DataRowView)("Num_Doc"))
                            Dim Serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(iSelectedCount), System.Data.DataRowView)("FolioSeries"))

                            Dim SerieBO As New BusinessLayer.CLS_SerieBAL
                            Dim SerieInfo As CLS_SerieInfo = SerieBO.GetSeriesBySerie(Serie)

                            ' Later steps index element 0 of this list and of its Documentos, so
                            ' an empty result throws inside the row's Try.
                            ListaOperaciones = ReceptorPagoBO.GetComplementoByPrepago(SerieInfo.BookId, CInt(IdPrepagoComplemento))
                            OperacionPrepago = PrepagoRow.GetOperacionByComprobante(SerieInfo, SerieInfo.BookId, CInt(IdPrepagoComplemento))

                            Dim InvoicesPagos As New CLS_InvoicesPagos

                            ' Receptor must be set on the loaded operation; its address is kept
                            ' here for the mailing step after generation.
                            EmailPrepago = OperacionPrepago.Receptor.Email
                            ' Marked as generated before the operation is handed to
                            ' CreateCfdWithLorvavexLibrary2 and UpdateStatusGenerado.
                            OperacionPrepago.IsGenerated = True

                            Dim ListaCdfiComplemento As New List(Of CLS_Pago)
                            For Each Item In ListaOperaciones
                                ' The date is parsed with the current culture and rewritten as
                                ' year-month-day, a literal T, then 24-hour time to the second.
                                Item.FechaPago = Convert.ToDateTime(Item.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                                ' An exchange rate of exactly "1" is blanked; any other value,
                                ' such as "17.25", is kept as written.
                                If Item.TipoCambioP = "1" Then Item.TipoCambioP = ""
                                ListaCdfiComplemento.Add(Item)
                            Next

                            ' Can return Nothing when neither a receiver nor a general addenda is
                            ' found.
                            Dim AddendaToFEC As CLS_AddendaInfo = GetAddendaToOperacion(OperacionPrepago)

                            ' The folio number is set to "0" before the comprobante is created.
                            OperacionPrepago.FolioNumber = CStr(0)

                            ' The cleaned complements are converted by ConvertPagotoCFDPago and
                            ' passed with the chosen addenda to build the new comprobante.
                            Dim newFactura As CLS_ComprobanteInfo = ReceptorPagoBO.CreateCfdWithLorvavexLibrary2(OperacionPrepago, ReceptorPagoBO.ConvertPagotoCFDPago(ListaCdfiComplemento), AddendaToFEC, Nothing)

                            ' From here on the prepayment operation carries the new comprobante's
                            ' book id, so the status update and policy calls below use that book.
                            OperacionPrepago.BookId = newFactura.OperationBookId

                            ' A new DAO bound to the book connection string from CONFIG replaces
                            ' the instance created at the top of the row.
                            OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK}
                            OperacionDAO.UpdateStatusGenerado(OperacionPrepago, "")

                            Dim SerieBO2 As New BusinessLayer.CLS_SerieBAL
                            Dim SerieInfo2 As CLS_SerieInfo = SerieBO2.GetSeriesBySerie(newFactura.FolioSeries)
                            ' OperationType comes from the series of the new comprobante's
                            ' FolioSeries and is set before Save.
                            newFactura.OperationType = SerieInfo2.OperationType
                            ComprobanteBO.Save(newFactura, Date.MinValue)

                            ' SerieInfo is reloaded from the series of the first related document
                            ' of the first complement.
                            SerieInfo = SerieBO2.GetSeriesBySerie(ListaOperaciones(0).Documentos(0).Serie) 'Datos de serie para el complemento de Pago

                            ' Only the first complement is posted; the returned policy folio is
                            ' stored on the operation and persisted by UpdateFolioPolizaCXC below.
                            OperacionPrepago.cxcFolioPoliza = ReceptorPagoBO.GenerarPolizaPago(ListaOperaciones(0), False, OperacionPrepago.IDCliente, Nothing, Date.MinValue)
                            ' The first complement is tied to the new comprobante's book id and id
                            ' before it is saved.
                            ListaCdfiComplemento(0).ComprobanteBookId = newFactura.ComprobanteBookId
                            ListaCdfiComplemento(0).ComprobanteId = newFactura.Id
                            ListaCdfiComplemento(0).Id = ListaOperaciones(0).Id
                            ' The id returned by Save replaces the one copied on the line above;
                            ' mailing and archiving use this returned id.
                            ListaCdfiComplemento(0).Id = ReceptorPagoBO.Save(ListaCdfiComplemento)

                            PrepagoRow.UpdateFolioPolizaCXC(OperacionPrepago, OperacionPrepago.IsCancelled)

                            If newFactura IsNot Nothing Then
                                ' Links the saved payment to the new comprobante and the
                                ' prepayment operation ids.
                                ReceptorPagoBO.UpdatePagoGen(ListaCdfiComplemento(0), newFactura.Id, newFactura.ComprobanteBookId, OperacionPrepago.Id)
                            End If

                            ' Runs when either the automatic mail flag or the automatic print flag
                            ' is set; any error here is swallowed so it does not fail the row.
                            If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                Try
                                    Dim Rp As New CLS_RecepcionPagosBAL
                                    Dim Email As String = String.Empty

                                    Email &= If(Not String.IsNullOrEmpty(EmailPrepago), EmailPrepago, String.Empty)
                                    ' With receiver A and default D the result is "A;D". With no
                                    ' receiver it is "D", and with no default it is "A". If the
                                    ' receiver equals the default, the result is that address
                                    ' once; if both are empty, the result is empty.
                                    Email = If(String.Compare(Email, gSystemConfig.DefaultMail) = 0, Email, $"{Email}{If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(Email), $";{gSystemConfig.DefaultMail}", gSystemConfig.DefaultMail), String.Empty)}")

                                    ' Sends using the saved payment id and the combined address
                                    ' list built above.
                                    Rp.EnvioCorreoPago(ListaCdfiComplemento(0).Id, Email, True, False, False, "", "")

                                Catch ex As Exception
                                End Try
                            End If

                            ' Sending to the archive needs a loaded config with Id > 0, a project
                            ' id > 0, a non-empty connection string and the automatic flag.
                            ' GetSinfConnectionString also updates the global
                            ' gZalrevikConnectionString.
                            Try
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                                    If gGeneralConfig.IdZalrevikProject > 0 Then
                                        gZalrevikConnectionString = GetSinfConnectionString()
                                        If Not String.IsNullOrEmpty(gZalrevikConnectionString) Then
                                            If gGeneralConfig.IsAutomaticSending2Zalrevik Then
                                                Dim Zalreviklib As New Business.CLS_IoXMLBAL.CLS_Interface2ZalrevikCore
                                                ' The payment is sent with the fixed "Clientes"
                                                ' argument, the archive connection string, the saved
                                                ' payment id and the new comprobante's UUID.
                                                Dim savePago As Integer = Zalreviklib.Save_Pago("Clientes", gZalrevikConnectionString, ListaCdfiComplemento(0).Id, newFactura.UUID)
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ' Archive errors are only logged for the current user under the
                                ' PRINT_GRID type; no message is shown.
                                Dim Bitacora_BO As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                Bitacora_BO.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.PRINT_GRID, ex.Message)
                            End Try

                        Catch ex As Exception
                            ' Only the exception message is shown, then processing moves on to the
                            ' next row.
                            MessageBox.Show(ex.Message & String.Empty)
                        Finally

                        End Try

                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                    Next

                    ' After all rows, the bar is hidden, the checks are cleared and the grid is
                    ' reloaded, so generated rows are refreshed from GetPrepagosXEmitir.
                    XtraProgressControl1.Visible = False
                    TempGridCheckMarksSelection.ClearSelection()
                    LoadPre_Pagos()
                Else
                    ' Answering No cancels all rows and shows a confirmation message.
                    MessageBox.Show("Timbrado de Pre-Pago Cancelado", "Timbrar Pre-Pago", MessageBoxButtons.OK)
                    Exit Sub
                End If
            Else
                MessageBox.Show("No se ha seleccionado Pre-Pago para Timbrar", "Timbrar Pre-Pago", MessageBoxButtons.OK)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Requires exactly one checked row; it shows that row's first payment complement in an
    ''' xFEC1120010 editor with document columns locked, and saves the edited payment only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub BarButtonItemModificar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemModificar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 1 Then

                ' The general configuration is loaded on demand if no earlier code has set it.
                If gGeneralConfig Is Nothing Then
                    Dim GenralConfigBO As New BusinessLayer.CLS_GeneralConfigBAL
                    gGeneralConfig = GenralConfigBO.LoadGeneralConfiguracion()
                End If

                Dim Message As String = String.Empty
                Dim CdfiOperacionBO As New CLS_OperacionBAL
                Dim CdfiOperacionDAO As New CLS_OperacionDAO
                Dim OperacionPrepago As New CLS_OperacionInfo
                Dim ReceptorPagoBO As New CLS_RecepcionPagosBAL
                Dim ComplementoPago As New CLS_Pago

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    Dim IdPrepagoComplemento As System.Double = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                    Dim Serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))

                    Dim SerieBO As New CLS_SerieBAL
                    Dim SerieInfo As CLS_SerieInfo = SerieBO.GetSeriesBySerie(Serie)
                    OperacionPrepago = CdfiOperacionBO.GetOperacionByComprobante(SerieInfo, SerieInfo.BookId, CInt(IdPrepagoComplemento))
                    ' Only the first complement of the prepayment is edited; an empty list throws
                    ' and the outer Catch shows the message.
                    ComplementoPago = ReceptorPagoBO.GetComplementoByPrepago(SerieInfo.BookId, CInt(IdPrepagoComplemento))(0)
                    ComplementoPago.FechaPago = Convert.ToDateTime(ComplementoPago.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")

                    Dim ListaComplemento As New List(Of CLS_Pago)
                    ListaComplemento.Add(ComplementoPago)

                    ' The editor is disposed when the Using block ends, after any save.
                    Using NuevoPago As New xFEC1120010

                        ' These two values are declared outside the document loop and reset for
                        ' each document, so a document with no matching UUID uses 0.
                        Dim numParcialidadAux As Integer = 0
                        Dim impPagadoAux As Double = 0
                        Dim ListadoDoctosRelacionadosPagoAux As New System.Collections.Generic.List(Of CLS_DoctoRelacionado)
                        Dim TotalPagoAux As Double = 0
                        Dim rfcReceptor As String = OperacionPrepago.Receptor.Rfc
                        Dim clientId As Integer = OperacionPrepago.IDCliente

                        ' The editor's currency list is filled before documents are added or
                        ' Decimales is called.
                        NuevoPago.Monedas = (New CLS_CFDIMonedaBAL).GetMonedas

                        ' If the complement has no related documents, no editor is shown and
                        ' nothing is saved.
                        If ComplementoPago.Documentos.Count > 0 Then

                            NuevoPago.Pago.MonedaP = ComplementoPago.MonedaP

                            For Each Documento As CLS_DoctoRelacionado In ComplementoPago.Documentos
                                numParcialidadAux = 0
                                impPagadoAux = 0
                                Dim InfoDoctoRel As New CLS_DoctoRelacionado
                                Dim listaDoctosRel As New List(Of CLS_DoctoRelacionado)
                                Dim impPagadoDR As Double = 0
                                ' Searches stored documents with the same UUID; if several match,
                                ' the last one sets the installment number and amount.
                                listaDoctosRel = ReceptorPagoBO.GetDocumentsByUUID(Documento.IdDocumento)

                                If listaDoctosRel IsNot Nothing Then
                                    For Each Item In listaDoctosRel
                                        If Item.IdDocumento = Documento.IdDocumento Then
                                            ' A blank installment number becomes 0; any other text
                                            ' is converted implicitly to Integer.
                                            numParcialidadAux = If(String.IsNullOrWhiteSpace(Item.NumParcialidad), 0, Item.NumParcialidad)
                                            impPagadoAux = Item.ImpPagado
                                        End If
                                    Next
                                End If

                                Dim ClientBO As New Client
                                Dim ClientInfo As New CLS_ClientInfo
                                ' With no client id on the operation, the client is found by RFC
                                ' alone; otherwise by RFC and id.
                                If clientId = 0 Then
                                    ClientInfo = ClientBO.GetClient(rfcReceptor)
                                Else
                                    ClientInfo = ClientBO.GetClient(rfcReceptor, clientId)
                                End If

                                ' A missing client or accounting account throws, which ends the
                                ' whole handler through the outer Catch before the editor opens.
                                If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.CveCtaContable) Then
                                    Throw New Exception($"El cliente con rfc [{rfcReceptor}] no tiene configurada una cuenta contable.")
                                End If

                                ' "PESOS" is matched case-insensitively and replaced with "MXN"
                                ' before the decimals lookup.
                                If String.Compare(Documento.MonedaDR, "PESOS", True) = 0 Then
                                    Documento.MonedaDR = "MXN"
                                End If

                                'Modificacion a tabla
                                Dim decimalesMoneda As Integer = 2
                                ' The starting value of 2 is always replaced by the editor's
                                ' decimal count for the document currency.
                                decimalesMoneda = NuevoPago.Decimales(Documento.MonedaDR)

                                ' Each document is copied into a new object with Id 0 instead of
                                ' being passed to the editor directly.
                                InfoDoctoRel.Id = 0
                                InfoDoctoRel.IdDocumento = Documento.IdDocumento
                                InfoDoctoRel.Serie = Documento.Serie
                                InfoDoctoRel.Folio = Documento.Folio
                                InfoDoctoRel.MonedaDR = Documento.MonedaDR
                                InfoDoctoRel.TipoCambioDR = Documento.TipoCambioDR
                                InfoDoctoRel.MetodoDePagoDR = Documento.MetodoDePagoDR
                                ' Uses the installment number found by UUID, or 1 when none was
                                ' found; a match of "3" gives 3, and no match or "0" gives 1.
                                InfoDoctoRel.NumParcialidad = If(numParcialidadAux > 0, numParcialidadAux, 1)
                                InfoDoctoRel.ImpSaldoAnt = Documento.ImpSaldoAnt
                                ' The paid amount comes from the complement's own document, not
                                ' from the amount found by UUID.
                                InfoDoctoRel.ImpPagado = Documento.ImpPagado
                                ' The remaining balance is rounded to the currency's decimals, for
                                ' example 100.456 with 2 decimals gives 100.46.
                                InfoDoctoRel.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Documento.ImpSaldoInsoluto), decimalesMoneda)
                                ListadoDoctosRelacionadosPagoAux.Add(InfoDoctoRel)
                            Next
                            ' Documents are set on the editor first, then the payment-level fields
                            ' are copied onto its Pago object.
                            NuevoPago.SetDocuments(ListadoDoctosRelacionadosPagoAux)
                            NuevoPago.Pago.Id = ComplementoPago.Id
                            NuevoPago.Pago.FechaPago = Convert.ToDateTime(ComplementoPago.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                            NuevoPago.Pago.FormaDePagoP = ComplementoPago.FormaDePagoP
                            NuevoPago.Pago.MonedaP = ComplementoPago.MonedaP
                            NuevoPago.Pago.TipoCambioP = ComplementoPago.TipoCambioP
                            NuevoPago.Pago.NumOperacion = ComplementoPago.NumOperacion
                            NuevoPago.Pago.RfcEmisorCtaOrd = ComplementoPago.RfcEmisorCtaOrd
                            NuevoPago.Pago.CtaOrdenante = ComplementoPago.CtaOrdenante
                            NuevoPago.Pago.RfcEmisorCtaBen = ComplementoPago.RfcEmisorCtaBen
                            NuevoPago.Pago.TipoCadPago = ComplementoPago.TipoCadPago
                            NuevoPago.Pago.CertPago = ComplementoPago.CertPago
                            NuevoPago.Pago.CadPago = ComplementoPago.CadPago
                            NuevoPago.Pago.SelloPago = ComplementoPago.SelloPago
                            NuevoPago.Pago.RFC = ComplementoPago.RFC


                            Dim Cuenta As String = ComplementoPago.CuentaPago

                            ' If CuentaPago is Nothing this call throws and the outer Catch shows
                            ' the message.
                            NuevoPago.CuentaPagoButtonEdit.Text = Cuenta.ToString


                            ' The tools group is hidden and the listed document columns are made
                            ' read-only, with the delete column hidden, so the documents cannot be
                            ' changed or removed.
                            NuevoPago.RibbonPageGroupHerramientas.Visible = False
                            NuevoPago.DocumentosGridView.Columns.Item("MonedaDR").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("TipoCambioDR").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("MetodoDePagoDR").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("NumParcialidad").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("ImpSaldoAnt").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("ImpPagado").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("ImpSaldoInsoluto").OptionsColumn.AllowEdit = False
                            NuevoPago.DocumentosGridView.Columns.Item("ImpPagado").OptionsColumn.AllowEdit = False
                            NuevoPago.EliminarGridColumn.Visible = False
                            NuevoPago.RazonSocialTextEdit.Text = OperacionPrepago.Receptor.RazonSocial

                            NuevoPago.TextEditTipoRelacion.Text = OperacionPrepago.TipoRelacionCFDIRelacionado
                            NuevoPago.TextEditUUIDRelacionado.Text = OperacionPrepago.UUIDCFDIRelacionado

                            ' The editor's Pago is saved only on OK, and its Id is set from the
                            ' value Save returns.
                            If NuevoPago.ShowDialog() = DialogResult.OK Then

                                Dim listComplementosAux As New List(Of CLS_Pago)
                                listComplementosAux.Add(NuevoPago.Pago)

                                listComplementosAux(0).Id = ReceptorPagoBO.Save(listComplementosAux)
                            End If

                        End If
                    End Using
                Next

            Else
                ' Zero or several checked rows both produce this message.
                MessageBox.Show("No se ha seleccionado Pre-Pago para Visualizar", "Visualizar", MessageBoxButtons.OK)
                Exit Sub

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid's data source with the pending prepayments; on error the full exception is
    ''' shown and the previous data source stays.
    ''' </summary>
    Private Sub LoadPre_Pagos()
        Try
            Dim ReceptorPagoBO As New CLS_RecepcionPagosBAL
            Dim ComplementoPagos As DataTable = ReceptorPagoBO.GetPrepagosXEmitir
            Me.GridControlPrePagos.DataSource = ComplementoPagos
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the addenda for the operation: a single addenda for the receiver RFC is used
    ''' whatever its type; with several, the first whose TipoComprobante equals the operation's type
    ''' id is used, or Nothing if none matches; with none, the first general addenda for the company
    ''' RFC and the operation's type is used, or Nothing.
    ''' </summary>
    Private Function GetAddendaToOperacion(OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo

        Dim Result As CLS_AddendaInfo = Nothing

        Dim MyAddenda_ As New CLS_AddendaInfo
        MyAddenda_.Rfc = OperacionInfo.Receptor.Rfc

        Dim AddendaBO As New CLS_AddendaBAL

        Dim Addendas As List(Of CLS_AddendaInfo) = AddendaBO.FindBy(MyAddenda_)
        If Addendas IsNot Nothing AndAlso Addendas.Count > 0 Then
            If Addendas.Count > 1 Then
                For Each Addenda_ As CLS_AddendaInfo In Addendas
                    ' The addenda's type is converted to Double to compare with the operation's
                    ' type id; for example, addendas of types 1 and 2 and an operation of type 2
                    ' select the second.
                    If CType(Addenda_.TipoComprobante, Double) = OperacionInfo.TipoComprobante.Id Then
                        Result = Addenda_
                        Exit For
                    End If
                Next
            Else
                Result = Addendas(0)
            End If
        Else
            ' Fallback search reuses the same filter object, switched to the company RFC, the
            ' operation's type and the general flag.
            Dim CompaniaBO As New CLS_CompaniaBAL
            Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBO.GetCompaniaInfo
            MyAddenda_.Rfc = CompaniaInfo.Rfc
            MyAddenda_.TipoComprobante = OperacionInfo.TipoComprobante.Id
            MyAddenda_.IsAddendaGeneral = True
            Addendas = AddendaBO.FindBy(MyAddenda_)
            If Addendas IsNot Nothing AndAlso Addendas.Count > 0 Then
                Result = Addendas(0)
            Else
                Result = Nothing
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Requires exactly one checked row and shows nothing otherwise; it builds a comprobante with
    ''' GetFakeComprobantePrepago, writes it through UpdatePrepagoTEMP, opens the preview, then
    ''' blanks the signature fields and writes it again.
    ''' </summary>
    Private Sub BarButtonItemVisualizar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItemVisualizar.ItemClick
        If TempGridCheckMarksSelection.SelectedCount = 1 Then

            If gGeneralConfig Is Nothing Then
                Dim GenralConfigBO As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GenralConfigBO.LoadGeneralConfiguracion()
            End If

            Dim Message As String = String.Empty
            Dim CdfiOperacionBO As New CLS_OperacionBAL
            Dim CdfiOperacionDAO As New CLS_OperacionDAO
            Dim OperacionPrepago As New CLS_OperacionInfo
            Dim ReceptorPagoBO As New CLS_RecepcionPagosBAL
            Dim ComplementoPago As New CLS_Pago
            Dim ComprobanteBO As New CLS_ComprobanteBAL
            Dim ListComplemento As New List(Of CLS_Pago)

            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Dim IdPrepagoComplemento As System.Double = CDbl(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Num_Doc"))
                Dim Serie As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))

                Dim SerieBO As New BusinessLayer.CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo = SerieBO.GetSeriesBySerie(Serie)
                ' Both the complement list and the operation are loaded with the same book and
                ' document number as in the other handlers.
                ListComplemento = ReceptorPagoBO.GetComplementoByPrepago(SerieInfo.BookId, CInt(IdPrepagoComplemento))
                OperacionPrepago = CdfiOperacionBO.GetOperacionByComprobante(SerieInfo, SerieInfo.BookId, CInt(IdPrepagoComplemento))

                Dim InvoicesPagos As New CLS_InvoicesPagos

                Dim ListaCdfiComplemento As New List(Of CLS_Pago)
                For Each Item In ListComplemento
                    ' Same date and exchange-rate cleanup as in the Timbrar handler, so the
                    ' preview is built from the same values.
                    Item.FechaPago = Convert.ToDateTime(Item.FechaPago).ToString("yyyy-MM-ddTHH:mm:ss")
                    If Item.TipoCambioP = "1" Then Item.TipoCambioP = ""
                    ListaCdfiComplemento.Add(Item)
                Next

                Dim AddendaToFEC As CLS_AddendaInfo = GetAddendaToOperacion(OperacionPrepago)
                Dim newFactura As CLS_ComprobanteInfo = CdfiOperacionBO.GetFakeComprobantePrepago(OperacionPrepago, ReceptorPagoBO.ConvertPagotoCFDPago(ListaCdfiComplemento), AddendaToFEC, Nothing)
                ' The comprobante's Id is replaced with the grid's document number before the
                ' temporary update.
                newFactura.Id = CInt(IdPrepagoComplemento)
                ' Called with no arguments before the first temporary update of each row.
                CdfiOperacionBO.AlterObservacionesPagos()
                CdfiOperacionBO.UpdatePrepagoTEMP(SerieInfo, newFactura)

                ' The first complement's id is passed to the preview; an empty list throws here,
                ' and this handler has no Try.
                Dim idPrepagoRef As Integer = ListComplemento(0).Id

                ' The preview receives both the comprobante and the prepayment reference id.
                CLS_FacturaPreview.ShowPreviewSelector(newFactura, idPrepagoRef)

                ' Certificate serial, SAT certificate, seal and original string are blanked once
                ' the preview returns, and the comprobante is written again so the temporary
                ' record does not keep them.
                newFactura.CertificateSerialNumber = String.Empty
                newFactura.CertificadoSAT = String.Empty
                newFactura.DigitalSeal = String.Empty
                newFactura.OriginalString = String.Empty
                CdfiOperacionBO.UpdatePrepagoTEMP(SerieInfo, newFactura)
            Next

        End If
    End Sub
End Class
