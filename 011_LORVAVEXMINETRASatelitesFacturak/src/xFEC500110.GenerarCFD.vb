' Turns the pre-invoices checked in this form's grid into CFD documents, one row at a time. The
' ribbon also offers Excel export, print preview, a find panel and a single-row complement dialog.
' For each checked row, the CFD button loads the row's series, operation and customer and runs the
' checks of the configured receivables posting process. It then builds the document through one
' CLS_OperacionBAL instance shared by the whole batch. A generated row is marked in the grid, may
' be posted to receivables, may yield a related credit note, and may be printed or mailed. Rows
' failing a check are reported and skipped, while a few failures end the whole batch.
Imports LORVAVEX.CFD.V33
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.PROCNASA.[GLOBAL]

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Rows are processed in selection order. A skipped row shows a message box and moves on with
    ''' Continue For. The Exit Sub paths stop the batch without InitData or the final summary: an
    ''' account missing from the catalog, a declined PUE payment, or no bank account chosen. The
    ''' Finally block still hides the progress control and clears the selection. Any exception not
    ''' handled inside the loop ends the batch and is shown by the outer Catch.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Try
            ' A missing selection object and an empty selection both lead to the same message at
            ' the end.
            If Not TempGridCheckMarksSelection Is Nothing Then
                If TempGridCheckMarksSelection.SelectedCount > 0 Then

                    Dim operationId As Integer
                    Dim serie As String
                    Dim cliente As New Client

                    ' One manager serves every row, so its m_ErrorLimites flag is state shared
                    ' across the batch.
                    Dim manager As New CLS_OperacionBAL
                    Dim serieBAL As New CLS_SerieBAL
                    Dim tipocomprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim configurationBL = New CLS_GeneralConfigBAL()
                    ' When the configuration is Nothing, the date prompt is skipped and
                    ' resultDialog becomes OK. The throw further down then reports the failure
                    ' through the outer Catch.
                    Dim configurationInfo = configurationBL.LoadGeneralConfiguracion()
                    Dim selectedDate As DateTime
                    Dim resultDialog As DialogResult
                    If configurationInfo IsNot Nothing AndAlso configurationInfo.MostrarFhaGenerarCFD Then

                        selectedDate = DateTime.Now
                        Using fhaGenerarCFD As New xFEC520010()
                            resultDialog = fhaGenerarCFD.ShowDialog(Me)
                            ' SelectedDate is read even after a cancel, but it is unused then,
                            ' since the batch only runs when resultDialog is OK.
                            selectedDate = fhaGenerarCFD.SelectedDate
                        End Using
                    Else
                        ' Without the prompt, the current date and time is used as the invoice
                        ' date for every row.
                        resultDialog = DialogResult.OK
                        selectedDate = DateTime.Now
                    End If
                    If configurationInfo IsNot Nothing Then
                        GetSinfConnectionString()
                    Else
                        Throw New Exception("No fue posible cargar la configuración general de facturak.")
                    End If
                    Dim OperationInfo As CLS_OperacionInfo
                    Dim SerieInfo As CLS_SerieInfo
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
                    Dim clienteInfo As CLS_ClientInfo
                    Dim ProductoInfo As New CLS_ProductoInfo()
                    Dim ProductoBLL As New CLS_ProductoBAL()
                    Dim dtProductoSinCta As DataTable
                    Dim sProductoSinCta As String = ""

                    ' This flag is set back to True at the start of each row. A product without
                    ' an account clears it, so that row skips generation; the final summary
                    ' follows the value left by the last row.
                    Dim isAddFolioComprobante As Boolean = True
                    ' Set when a row falls before the process period; it only changes the title of
                    ' the final summary.
                    Dim ErrorFechas As Boolean = False
                    If resultDialog = DialogResult.OK Then

                        XtraProgressControl1.Visible = True
                        XtraProgressControl1.BringToFront()

                        XtraProgressControl1.Reset()
                        ' The maximum equals the number of checked rows. PerformStep runs only for
                        ' rows that have detail lines and get past the date, customer and account
                        ' checks, so skipped rows leave the bar short of full.
                        XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                        ' DoEvents lets the progress control paint before the first row is
                        ' processed.
                        Application.DoEvents()
                        cargaVariableGlobales()

                        For x As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            ' Reset per row so that the product message names only a product of
                            ' the current row.
                            isAddFolioComprobante = True
                            sProductoSinCta = ""

                            ' Both values come from the checked row's num_doc and serie columns. A
                            ' conversion failure throws and ends the batch through the outer
                            ' Catch.
                            operationId = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), System.Data.DataRowView)("num_doc"))

                            serie = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), System.Data.DataRowView)("serie"))
                            SerieInfo = serieBAL.GetSeriesBySerie(serie)

                            ' A series flagged OmitirFactura only gets a message; the row is
                            ' skipped without advancing the progress bar.
                            If (SerieInfo.OmitirFactura) Then
                                MessageBox.Show("Esta serie no está configurada para generar facturas.")
                            Else
                                ' The voucher type comes from the series' OperationType, and
                                ' GetOperacion loads the operation by series and document number.
                                TipoComprobanteInfo = tipocomprobanteBAL.GetTipoComprobante(CInt(SerieInfo.OperationType))
                                OperationInfo = manager.GetOperacion(SerieInfo, operationId)

                                ' Both invoice date fields get the batch date, so all rows of one
                                ' batch carry the same date.
                                OperationInfo.InvoiceDate = selectedDate
                                OperationInfo.FechaFactura = selectedDate
                                OperationInfo.TipoComprobante = TipoComprobanteInfo

                                'Valida Fechas
                                If OperationInfo.InvoiceDate < New DateTime(AnioProceso, MesProceso, 1) Then
                                    ' The cutoff is day 1 of the month in AnioProceso and
                                    ' MesProceso. With MesProceso 3, a date in month 2 or earlier
                                    ' of that year lands here. All rows share one date, so either
                                    ' each row reaching this check fails or none does. The row is
                                    ' skipped silently, without a progress step.
                                    ErrorFechas = True
                                    Continue For
                                End If


                                ' An IDCliente of 0 looks the customer up by RFC alone; otherwise
                                ' both the RFC and the id are used.
                                If OperationInfo.IDCliente = 0 Then
                                    clienteInfo = cliente.GetClient(OperationInfo.Receptor.Rfc)
                                Else
                                    clienteInfo = cliente.GetClient(OperationInfo.Receptor.Rfc, OperationInfo.IDCliente)
                                End If

                                ' Under CFDI 4.0 a customer without a fiscal regime is reported
                                ' and the row skipped. Other versions let an empty regime through
                                ' and copy it to the receptor.
                                If String.IsNullOrEmpty(clienteInfo.RegimenFiscalReceptor) AndAlso
                                   configurationInfo.CFDVersion = eCFDVersion.CFDI40 Then

                                    MessageBox.Show("El Cliente " + clienteInfo.RFC + " no tiene configurado el Régimen fiscal. Prefactura: " _
                                                                   + serie + CStr(operationId), "Clientes",
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information)
                                    Continue For
                                End If

                                ' The receptor's regime is taken from the customer record,
                                ' replacing what GetOperacion loaded.
                                OperationInfo.Receptor.RegimenFiscalReceptor = clienteInfo.RegimenFiscalReceptor

                                ' Rows without detail lines are not generated.
                                If OperationInfo.Detalle.Count > 0 Then

                                    ' Starts as the global automatic-posting setting. For this row
                                    ' it then decides the account checks, the PUE payment prompt
                                    ' and the receivables posting below.
                                    Dim ContabilizaAutomaticaFiltrar = configurationInfo.CxCContabilizaAutomatica
                                    ' Document 1 of the eConfigGral book supplies header row 0,
                                    ' which holds the filter settings read next.
                                    Dim book = New CLS_Book().GetBook("eConfigGral")
                                    Dim docConfig = New CLS_Book_Document(book)
                                    docConfig.SetNumDocto(1)

                                    ' A FiltraFacturasAPolizas value of "S", compared without
                                    ' case, turns on filtering by payment method.
                                    If String.Compare(CStr(docConfig.dtEnc.Rows(0)("FiltraFacturasAPolizas")), "S", True) = 0 Then
                                        ' This String.Compare is case-sensitive and returns 0 on a
                                        ' match. 0 And True gives False, while -1 or 1 And True
                                        ' gives a nonzero value, read as True. So when
                                        ' CveFiltroFacturasAPolizas equals MetodoPago the row is
                                        ' not posted; otherwise posting follows
                                        ' CxCContabilizaAutomatica.
                                        ContabilizaAutomaticaFiltrar = String.Compare(CStr(docConfig.dtEnc.Rows(0)("CveFiltroFacturasAPolizas")), OperationInfo.MetodoPago, False) And configurationInfo.CxCContabilizaAutomatica
                                    End If

                                    ' Under the LORVAVEX process the customer must carry an
                                    ' account, and the row's products are checked against the list
                                    ' of products lacking one.
                                    If configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.LORVAVEX Then

                                        ' A customer with no CveCtaContable is reported and
                                        ' skipped only when automatic posting applies to this row.
                                        If (String.IsNullOrEmpty(clienteInfo.CveCtaContable) AndAlso
                                           (configurationInfo.CFDVersion = eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = eCFDVersion.CFDI40)) AndAlso ContabilizaAutomaticaFiltrar Then

                                            MessageBox.Show("El Cliente " + clienteInfo.RFC + " no Tiene una CveCtaContable. Prefactura: " _
                                                            + serie + CStr(operationId), "Clientes", MessageBoxButtons.OK)
                                            Continue For
                                        End If

                                        'Valida que productos no tengan cuentaCXC o CtaIta.
                                        If (configurationInfo.CFDVersion = eCFDVersion.CFDI33 Or
                                           gGeneralConfig.CFDVersion = eCFDVersion.CFDI40) AndAlso ContabilizaAutomaticaFiltrar Then
                                            ' The list of products lacking accounts is queried
                                            ' again for each row that reaches this check.
                                            dtProductoSinCta = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                            For j As Integer = 0 To OperationInfo.Detalle.Count - 1
                                                ' Single quotes are doubled to escape the
                                                ' DataTable.Select literal, e.g. key O'Neil becomes
                                                ' Clave='O''Neil'. Any match clears
                                                ' isAddFolioComprobante, so this row is not
                                                ' generated. sProductoSinCta keeps only
                                                ' the last matching key.
                                                Dim drSinCta() As DataRow = dtProductoSinCta.[Select]("Clave='" + OperationInfo.Detalle(j).Identificacion.ToString().Replace("'", "''") + "'")
                                                If Not IsNothing(drSinCta) AndAlso drSinCta.Length > 0 Then
                                                    sProductoSinCta = OperationInfo.Detalle(j).Identificacion.ToString()
                                                    isAddFolioComprobante = False
                                                End If
                                            Next
                                        End If

                                    End If

                                    ' The DORLATIX process looks the customer up again, then
                                    ' validates the peso or dollar accounts and every product
                                    ' before generation.
                                    If ContabilizaAutomaticaFiltrar AndAlso configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.DORLATIX Then

                                        ' This posting object only validates the row; a separate
                                        ' one is created later for the posting itself.
                                        Dim ContaSM = New DorlaTix.CLS_ContabilizaBAL

                                        'Valida Cliente
                                        clienteInfo = Nothing
                                        ' From here on clienteInfo is the record found by RFC and
                                        ' trade name through the DORLATIX class. The account
                                        ' checks further down use it instead of the customer
                                        ' loaded above.
                                        clienteInfo = ContaSM.GetClient(OperationInfo.Receptor.Rfc, OperationInfo.Receptor.NombreComercial)

                                        'Se valida que el Cliente exista (RFC, NombreComercial)    (Dolares y Pesos).
                                        If clienteInfo Is Nothing Then
                                            MessageBox.Show("El Cliente RFC[" + OperationInfo.Receptor.Rfc + "], Nombre comercial [" + OperationInfo.Receptor.NombreComercial + "] no existe en Catálogo de Clientes. Prefactura: " _
                                                            + serie + CStr(operationId), "Clientes", MessageBoxButtons.OK)
                                            Continue For
                                        End If

                                        'Cuenta de Cliente para facturas en pesos
                                        If OperationInfo.Moneda = "MXN" Then
                                            If (String.IsNullOrEmpty(clienteInfo.CveCtaContable) AndAlso
                                               configurationInfo.CFDVersion = eCFDVersion.CFDI33) Or (gGeneralConfig.CFDVersion = eCFDVersion.CFDI40 AndAlso ContabilizaAutomaticaFiltrar) Then
                                                MessageBox.Show("El Cliente " + clienteInfo.RFC + " no Tiene una CveCtaContable. Prefactura: " _
                                                                + serie + CStr(operationId), "Clientes", MessageBoxButtons.OK)
                                                Continue For
                                            End If
                                        End If

                                        'Validar cuenta de cliente para facturas en dólares
                                        Dim resultcta As String
                                        If OperationInfo.Moneda = "USD" Then
                                            ' Returns an empty string when the dollar accounts are
                                            ' in order. Any text is shown as the problem, and the
                                            ' row is skipped.
                                            resultcta = ContaSM.ValidaCuentasConfiguradasDolares(clienteInfo.RFC, clienteInfo.NombreComercial)
                                            If Not String.IsNullOrEmpty(resultcta) Then
                                                MessageBox.Show("Factura en Dólares. " + resultcta + " Cliente RFC: " + clienteInfo.RFC + " Prefactura: " _
                                                                + serie + CStr(operationId), "Clientes", MessageBoxButtons.OK)
                                                Continue For
                                            End If
                                        End If

                                        'Valida productos sin cuentas
                                        Dim sMensProductos As String = ""
                                        ' Every line's product is checked, with its key trimmed,
                                        ' and the problems are collected into one message. The
                                        ' user sees all missing accounts of the row at once before
                                        ' it is skipped.
                                        For i As Integer = 0 To OperationInfo.Detalle.Count - 1
                                            Dim cveProducto As String = OperationInfo.Detalle(i).Identificacion.ToString().Trim
                                            Dim dgrProductosSinCtas = ContaSM.ValidaProductosSin2cuentas(cveProducto)

                                            If Not String.IsNullOrEmpty(CStr(dgrProductosSinCtas)) Then
                                                sMensProductos &= "Producto: " & cveProducto & ". " & dgrProductosSinCtas & " Prefactura: " _
                                                               & serie & operationId & vbNewLine
                                            End If
                                        Next

                                        If Not String.IsNullOrEmpty(sMensProductos) Then
                                            MessageBox.Show(sMensProductos, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Continue For
                                        End If

                                    End If


                                    ' Only the LORVAVEX product check clears this flag; every
                                    ' other failed check has already left the row through Continue
                                    ' For or Exit Sub.
                                    If isAddFolioComprobante = True Then

                                        ' The addenda is chosen by receptor RFC, voucher operation
                                        ' type and order number, and is passed to each generation
                                        ' attempt below.
                                        Dim Addenda = CLS_Addenda.SelectAddenda(OperationInfo.Receptor.Rfc, CStr(OperationInfo.TipoComprobante.TipoOperacion), OperationInfo.NumeroOrden)

                                        ' A PUE invoice with automatic posting first needs its
                                        ' customer account to exist in the chart of accounts. The
                                        ' user then decides whether a payment is generated along
                                        ' with the invoice.
                                        If (configurationInfo.CFDVersion = eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = eCFDVersion.CFDI40) AndAlso
                                           OperationInfo.TipoComprobante.TipoCfd = TypeCFD.Factura AndAlso OperationInfo.MetodoPago = "PUE" AndAlso ContabilizaAutomaticaFiltrar Then

                                            If configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.LORVAVEX Then

                                                ' A missing account ends the whole batch rather than
                                                ' skipping the row.
                                                If IsNothing(New CLS_CuentaContableBAL().GetCuentaInfo(clienteInfo.CveCtaContable)) Then
                                                    MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", clienteInfo.CveCtaContable))
                                                    Exit Sub
                                                End If
                                            End If

                                            If configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.DORLATIX Then

                                                'Cuenta de Cliente para facturas en pesos
                                                If OperationInfo.Moneda = "MXN" Then

                                                    ' Under DORLATIX only peso invoices have the account
                                                    ' checked here; dollar invoices were already checked
                                                    ' by ValidaCuentasConfiguradasDolares.
                                                    If IsNothing(New CLS_CuentaContableBAL().GetCuentaInfo(clienteInfo.CveCtaContable)) Then
                                                        MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", clienteInfo.CveCtaContable))
                                                        Exit Sub
                                                    End If

                                                End If
                                            End If


                                            ' Holds the DialogResult of the question; the
                                            ' comparisons below work on it through late binding.
                                            Dim GenerarPago As Object

                                            GenerarPago = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?", _
                                                                      "Pago", _
                                                                      MessageBoxButtons.YesNo, _
                                                                      MessageBoxIcon.Question
                                                                       )

                                            ' GenPago is set on the operation that is passed to
                                            ' generation.
                                            OperationInfo.GenPago = IIf(GenerarPago = System.Windows.Forms.DialogResult.Yes, True, False)

                                            'Si el usuario selecciona "Si" genera pago
                                            If GenerarPago = System.Windows.Forms.DialogResult.Yes Then
                                                ' When the operation has no payment account,
                                                ' AyudaCuentasPago is shown over a temporary
                                                ' ButtonEdit, and the chosen EditValue becomes the
                                                ' account. Choosing nothing ends the batch.
                                                If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then

                                                    Dim Cuenta As ButtonEdit = New ButtonEdit()
                                                    RecepcionDePagos.AyudaCuentasPago(Cuenta)
                                                    If Cuenta.EditValue IsNot Nothing Then
                                                        OperationInfo.CveCtaContablePago = CStr(Cuenta.EditValue)

                                                    Else
                                                        MessageBox.Show("Debe seleccionar una cuenta de banco para el pago.")

                                                        Exit Sub
                                                    End If

                                                End If

                                                'Si el usuario cancela la generación no permite continuar
                                            Else
                                                ' Answering No stops the batch entirely, not just
                                                ' this row.
                                                Exit Sub
                                            End If
                                        End If

                                        Dim CfdInfoBasic As CLS_ComprobanteInfo = Nothing
                                        ' A failure whose message says the tax transfer lies
                                        ' outside its lower and upper limits is retried once, with
                                        ' m_ErrorLimites set on the shared manager. Any other
                                        ' failure is shown and leaves CfdInfoBasic as Nothing. The
                                        ' row is then neither marked nor posted, but the batch
                                        ' continues. An exception from the retry leaves this Catch
                                        ' and ends the batch through the outer handler.
                                        Try
                                            CfdInfoBasic = manager.CreateCfdWithLorvavexLibrary2(OperationInfo, Addenda)
                                        Catch ex As Exception
                                            If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                                manager.m_ErrorLimites = True
                                                CfdInfoBasic = manager.CreateCfdWithLorvavexLibrary2(OperationInfo, Addenda)

                                                ' The limit flag is cleared once this row's CFD
                                                ' was produced.
                                                manager.m_ErrorLimites = False
                                            Else
                                                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                            End If
                                        End Try

                                        ' Created per row with the system connection string. It
                                        ' prints and mails both the invoice and any advance credit
                                        ' note.
                                        Dim sucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL With
                                        {
                                            .ConnectionString = CONFIG.SystemConnectionString
                                        }

                                        If Not CfdInfoBasic Is Nothing Then

                                            ' IsGenerated is written to the grid row's data view
                                            ' before posting, so an exception during posting still
                                            ' leaves the row marked.
                                            TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("IsGenerated") = 1
                                            '10. CONTABILIZACION CXC
                                            If ContabilizaAutomaticaFiltrar = True Then
                                                If configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.LORVAVEX Then
                                                    Dim msg As String = ""
                                                    'Factura
                                                    Dim ContaBAL As New Procesos.CLS_ContabilizaBAL
                                                    Dim BookId As Integer = SerieInfo.BookId
                                                    Dim NumEnc As String = OperationInfo.FolioNumber
                                                    ' The invoice document is fetched by series and
                                                    ' folio text, then posted as "F" for an invoice or
                                                    ' "N" for a credit note. The message shows whatever
                                                    ' text the posting call returns.
                                                    Dim bkInfo As CLS_Book_Document = ContaBAL.ObtenInfoFACTURA(SerieInfo.Serie, NumEnc)
                                                    'Si es Factura
                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Factura Then
                                                        msg = ContaBAL.ContabilizaFactura("F", bkInfo)
                                                        MessageBox.Show("CxC Contabilización Factura: " + msg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                    'NotaCredito
                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.NotaDeCredito Then
                                                        msg = ContaBAL.ContabilizaNotaDeCredito("N", bkInfo)
                                                        MessageBox.Show("CxC Contabilización Nota de Crédito: " + msg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                ElseIf configurationInfo.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.DORLATIX Then
                                                    ' Only invoices are posted in this branch, so a
                                                    ' credit note under DORLATIX gets no receivables
                                                    ' posting here.
                                                    Dim mensajeContable As String = ""
                                                    Dim ContaSM = New DorlaTix.CLS_ContabilizaBAL
                                                    Dim BookIdX As Integer = SerieInfo.BookId
                                                    ' CInt needs a numeric folio; a non-numeric
                                                    ' FolioNumber throws and ends the batch. The
                                                    ' LORVAVEX branch above passes the folio as text.
                                                    Dim numFac As Integer = CInt(OperationInfo.FolioNumber)
                                                    ' The folio round-trips through Integer, so a
                                                    ' FolioNumber of "0042" reaches ObtenInfoFACTURA as
                                                    ' "42".
                                                    Dim bkInfoSM As CLS_Book_Document = ContaSM.ObtenInfoFACTURA(SerieInfo.Serie, CStr(numFac))
                                                    'Si es Factura
                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Factura Then
                                                        mensajeContable = ContaSM.ContabilizaFactura("F", bkInfoSM)
                                                        MessageBox.Show("CxC Contabilización Factura GSM: " + mensajeContable, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                End If
                                            End If

                                            ' For an invoice whose related-CFDI type is "07", the
                                            ' relation status is set and CreateNotaByComprobante
                                            ' builds a credit note from the new document. That
                                            ' note is then generated, printed or mailed, and
                                            ' posted.
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(CInt(SerieInfo.OperationType)).TipoCfd = TypeCFD.Factura AndAlso OperationInfo.TipoRelacionCFDIRelacionado = "07" Then

                                                Dim documentoRelacionBAL As New CLS_DocumentoRelacionBAL
                                                Dim NotaInfo As New CLS_OperacionInfo
                                                documentoRelacionBAL.SetEstatusRelacion(CfdInfoBasic, True)
                                                ' When CreateNotaByComprobante returns Nothing, no
                                                ' note is generated, sent or posted.
                                                NotaInfo = documentoRelacionBAL.CreateNotaByComprobante(CfdInfoBasic)

                                                If Not IsNothing(NotaInfo) Then
                                                    Dim AddendaNota = CLS_Addenda.SelectAddenda(NotaInfo.Receptor.Rfc, CStr(NotaInfo.TipoComprobante.TipoOperacion), NotaInfo.NumeroOrden)
                                                    ' A failure while building the note is not caught
                                                    ' here; it ends the batch through the outer Catch.
                                                    Dim CfdInfoNota As CLS_ComprobanteInfo = manager.CreateCfdWithLorvavexLibrary2(NotaInfo, AddendaNota)

                                                    If Not CfdInfoNota Is Nothing Then
                                                        If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then

                                                            ' Both actions are requested only when
                                                            ' configurationInfo.SeEnviaAlGenerar and the global
                                                            ' print flag are both on. Otherwise the global send
                                                            ' flag selects the (False, True) call. Without it,
                                                            ' the (True, False) call is made, which is the case
                                                            ' when only the global print flag is on.
                                                            If configurationInfo.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                                                sucursalBAL.PrintAndSendByMail(CfdInfoNota, True, True)

                                                            Else

                                                                If gGeneralConfig.SeEnviaAlGenerar Then
                                                                    sucursalBAL.PrintAndSendByMail(CfdInfoNota, False, True)
                                                                Else
                                                                    sucursalBAL.PrintAndSendByMail(CfdInfoNota, True, False)
                                                                End If

                                                            End If

                                                        End If
                                                    End If

                                                    ' The advance note is posted with the LORVAVEX
                                                    ' posting class whatever process is configured.
                                                    If ContabilizaAutomaticaFiltrar Then
                                                        Dim mensaje As String = ""

                                                        'Nota
                                                        Dim ContaBALNota As New Procesos.CLS_ContabilizaBAL
                                                        Dim BookIdNota As Integer = NotaInfo.Serie.BookId
                                                        ' The note's series and folio come from NotaInfo,
                                                        ' and the folio goes through the same numeric round
                                                        ' trip as the DORLATIX posting.
                                                        Dim NumEncNota As Integer = CInt(NotaInfo.FolioNumber)
                                                        Dim bkInfoNota As CLS_Book_Document = ContaBALNota.ObtenInfoFACTURA(NotaInfo.Serie.Serie, CStr(NumEncNota))
                                                        mensaje = ContaBALNota.ContabilizaNotaDeCredito("N", bkInfoNota)
                                                        MessageBox.Show("CxC Contabilización Nota de Crédito del anticipo: " + mensaje, "", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                                    End If
                                                End If

                                            End If

                                            ' GenerarFacturaFija runs only for operations whose
                                            ' IDFacturaFija is zero or negative, after the invoice
                                            ' was generated.
                                            If OperationInfo.IDFacturaFija <= 0 Then
                                                GenerarFacturaFija(CfdInfoBasic, OperationInfo)
                                            End If

                                            ' The invoice uses the same choice of print and send
                                            ' flags as the advance note.
                                            If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then

                                                If configurationInfo.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                                    sucursalBAL.PrintAndSendByMail(CfdInfoBasic, True, True)

                                                Else

                                                    If gGeneralConfig.SeEnviaAlGenerar Then
                                                        sucursalBAL.PrintAndSendByMail(CfdInfoBasic, False, True)
                                                    Else
                                                        sucursalBAL.PrintAndSendByMail(CfdInfoBasic, True, False)
                                                    End If

                                                End If

                                            End If

                                        End If
                                    Else
                                        ' This row is reported but still advances the progress
                                        ' bar, unlike rows skipped with Continue For.
                                        MessageBox.Show("El Producto " + sProductoSinCta + vbNewLine + " no tiene Configurado una CveCtaContable. Pre-Factura: " _
                                                        + serie + CStr(operationId), "Productos", MessageBoxButtons.OK)
                                    End If

                                    XtraProgressControl1.PerformStep()
                                    ' DoEvents repaints the bar and keeps the form responsive
                                    ' between rows.
                                    Application.DoEvents()

                                End If

                            End If

                        Next

                        XtraProgressControl1.Visible = False

                        ' The selection is cleared before InitData runs, and once more in Finally.
                        TempGridCheckMarksSelection.ClearSelection()

                        TempGridCheckMarksSelection.ClearSelection()
                        InitData()
                        If isAddFolioComprobante Then
                            Dim titulo = "generado(s) correctamente"
                            Dim tipo As String = String.Empty
                            Dim msgAdicional As String = String.Empty

                            If ErrorFechas = True Then
                                ' This title replaces the success text when any row failed the
                                ' date check, even if other rows were generated.
                                titulo = "Existen facturas que son anterior al Mes y Año en proceso"
                            End If

                            ' The type text is set only for CFD, CFDI22, CFDI and CFDI32. For
                            ' other versions such as CFDI33 or CFDI40, tipo stays empty and the
                            ' message begins with a space before the title.
                            If configurationInfo.CFDVersion = eCFDVersion.CFD OrElse
                               configurationInfo.CFDVersion = eCFDVersion.CFDI22 Then
                                tipo = "CFD(s)"
                            ElseIf (configurationInfo.CFDVersion = eCFDVersion.CFDI OrElse configurationInfo.CFDVersion = eCFDVersion.CFDI32) AndAlso Not configurationInfo.CFDIEnProduccion Then
                                tipo = "CFDi(s)"
                                ' The test-mode warning appears only for CFDI and CFDI32 when
                                ' CFDIEnProduccion is off.
                                msgAdicional = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
                            ElseIf (configurationInfo.CFDVersion = eCFDVersion.CFDI OrElse configurationInfo.CFDVersion = eCFDVersion.CFDI32) AndAlso configurationInfo.CFDIEnProduccion Then
                                tipo = "CFDi(s)"
                            End If

                            MessageBox.Show($"{tipo} {titulo}. {msgAdicional}", "Presione el boton para continuar",
                                             MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                    End If

                Else
                    MessageBox.Show("Debe seleccionar al menos un documento para generar.")
                End If

            Else
                MessageBox.Show("Debe seleccionar al menos un documento para generar.")
            End If

        Catch ex As Exception
            ' Shows the message of any exception not handled inside the loop, including the
            ' missing-configuration throw.
            MessageBox.Show(ex.Message & "")
        Finally
            ' Runs on every exit, including Exit Sub and a cancelled date dialog, so the progress
            ' control is hidden and the checks are cleared each time.
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub


    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick
        ' Exports GridControl1 to an Excel file and opens it through CLS_Excel.
        CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ' Opens the print preview of GridView1 with its current rows.
        Me.GridView1.ShowPrintPreview()
    End Sub

    Private Sub searchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles searchBarButtonItem.ItemClick
        ' Shows the grid's find panel for searching the listed rows.
        Me.GridView1.ShowFindPanel()
    End Sub

    Private Sub NotariosBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotariosBarButtonItem.ItemClick
        Try
            ' Exactly one checked row is required. Zero rows only warns, while more than one also
            ' clears the selection so the user picks again.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show($"Se ha seleccionado más de una Pre-Factura para agregar el complemento,{vbNewLine}" +
                                $"Debe seleccionar únicamente una pre-factura para agregar el complemento.{vbNewLine}" +
                                "No se realizará ninguna acción.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            ' The num_doc of the single checked row is handed to xFEC860010 before it is shown
            ' modally. The selection is left unchanged afterward.
            Dim operationId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView)("num_doc"))
            Using createBasicField = New xFEC860010()
                createBasicField.OperationId = operationId
                createBasicField.ShowDialog()
            End Using
        Catch ex As Exception
            ' Errors, such as a num_doc that can't be converted, are shown with the information
            ' icon.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
