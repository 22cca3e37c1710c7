' Records customer payments against income invoices. Each payment method validates a list of
' invoice operations and turns each one into a related-document row. That row holds the partiality
' number, previous balance, paid amount and outstanding balance. The method then preloads a
' payment dialog. After the user accepts, it creates a payment operation, stamps it through
' CLS_RecepcionPagosBAL, saves the payment and links it to the stamped voucher. The Generar
' methods may then post an accounting entry chosen by gGeneralConfig.idCxCProcesoDeContabilizacion
' and mail the payment, while the Timbrar methods re-stamp the existing payment identified by IDP,
' and GenerarPagoMulti only returns the edited payment without stamping. All methods share the
' module-level gGeneralConfig, loaded on first use, and gSinfConnectionString for ledger balance
' queries; each payment method catches its own errors and reports them in a message box, so
' callers learn of failure only from a False or Nothing result.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CLS_GeneralConfigBAL = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
Imports CLS_ComprobanteBAL = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBacklog.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Procesos.DorlaTix
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BCP.BusinessLayer
Imports System.IO
''' <summary>
''' Holds no state beyond the two UI hooks and the two fields below, so one instance can run several
''' flows one after another; TableAux is the only field a flow rebuilds, and only GenerarPago does
''' so.
''' </summary>
Public Class CLS_RecepcionPagos
    ''' <summary>
    ''' Optional status-bar item; when it is Nothing, SetProgramMessage does nothing, so every flow
    ''' also runs without a host ribbon.
    ''' </summary>
    Public Property ProgramMessageBarStaticItem As BarStaticItem
    ''' <summary>
    ''' Must be set before calling methods that show the wait form unconditionally. GenerarPago
    ''' and GenerarPagoGSM_copiaFrm skip it when OmitirSplash is True.
    ''' </summary>
    Public Property SplashScreenManager1 As SplashScreenManager

    ''' <summary>
    ''' Instance-wide business object; only TimbrarPago reads related documents through it, while
    ''' each payment method also creates its own local CLS_RecepcionPagosBAL for its other calls.
    ''' </summary>
    Dim RecepcionPagoBAL As New CLS_RecepcionPagosBAL
    ''' <summary>
    ''' Auxiliary invoice table with the columns Folio, Serie, OperBookId and OperId, rebuilt by
    ''' createTableAuxPago and filled by AddFactAux during GenerarPago, which hands it to
    ''' GenerarPolizaPago under the Papaya and Aldevia processes. It lives on the instance, so each
    ''' GenerarPago call replaces the table of the previous call.
    ''' </summary>
    Dim TableAux As DataTable

    ''' <summary>
    ''' Re-stamps the payment stored under IDP for the given invoices. It rebuilds the related
    ''' documents from payment rows already saved for each UUID and shows the dialog with the
    ''' payment account and paid amounts locked. It then reuses the operation found by the original
    ''' voucher's series and folio, stamps through ConvertPagotoCFDPago, saves the voucher and
    ''' relinks it to IDP. It returns True only when the dialog is accepted and every step
    ''' completes; on cancel or error it returns False, and OperacionPago keeps whatever was
    ''' assigned before the failure.
    ''' </summary>
    Public Function TimbrarPago(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, IDP As Integer) As Boolean
        Dim Flag As Boolean
        Try
            ' Configuration is loaded once into the shared gGeneralConfig and reused by later
            ' calls in the session; every payment method repeats this lazy check before reading
            ' any setting.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If
            ' Receives the related UUID typed in the dialog; it stays empty when the dialog is
            ' cancelled.
            Dim LineasColumns As String = String.Empty
            Using xFEC1120010 As New xFEC1120010
                With xFEC1120010
                    .RibbonPageGroupHerramientas.Visible = True 'Aqui se hizo visible el boton de herramientas 
                    ' The related-document and related-UUID layout items are forced visible so the
                    ' user can enter a related UUID, which is read back from UUIDRelacionado once
                    ' the dialog returns OK.
                    .LayoutControlItemrelacionado.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    .LayoutControlItemUUIDRel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    ' bandera and pago hold the partiality number and paid amount of a previous
                    ' payment row for the current invoice; both are reset at the start of each
                    ' pass.
                    Dim bandera As Integer = 0
                    Dim pago As Double = 0
                    Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL
                    ' An empty list ends in the exception of the Else branch, so the dialog is
                    ' never shown without invoices.
                    If OperacionList.Count > 0 Then
                        ' A Nothing entry is rejected before any row is read, because every later
                        ' step dereferences the rows and the first row in particular.
                        If OperacionList.Contains(Nothing) Then
                            Throw New Exception("Se selecciono al menos un Pago.")
                        End If
                        Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
                        ' The first invoice fixes the receiver RFC that every other row must
                        ' match; its client id is used for all client lookups and is copied onto
                        ' the new operation.
                        Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                        Dim clienteid As Integer = OperacionList.Item(0).IDCliente
                        Dim cuentaPago As String

                        ' The currency catalog is put on the form before the loop asks the form
                        ' for each currency's decimal places.
                        .Monedas = New CLS_CFDIMonedaBAL().GetMonedas
                        For Each row As CLS_OperacionInfo In OperacionList
                            'Buscando todos los documentos relacionados con el UUID
                            Dim Docto As New CLS_DoctoRelacionado
                            Dim DocumentosRelacionados As New List(Of CLS_DoctoRelacionado)
                            Dim CantidadDEpagoo As Double = 0
                            ' Resetting here keeps a partiality or paid amount found for one UUID
                            ' from carrying into the next invoice.
                            bandera = 0
                            pago = 0

                            ' Payment rows already saved for this UUID. When a row's IdDocumento
                            ' equals the UUID, its partiality number and paid amount are kept, and
                            ' the last such row wins. A blank NumParcialidad counts as 0, which
                            ' later becomes partiality 1.
                            DocumentosRelacionados = RecepcionPagoBAL.GetDocumentsByUUID(row.UUID)
                            If Not DocumentosRelacionados Is Nothing Then
                                For Each Doc In DocumentosRelacionados
                                    If Doc.IdDocumento = row.UUID Then
                                        bandera = IIf(String.IsNullOrWhiteSpace(Doc.NumParcialidad), 0, Doc.NumParcialidad)

                                        pago = Doc.ImpPagado
                                    End If
                                Next
                            End If

                            'VALIDACIONES 
                            If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                                ' Only income (Ingreso) vouchers can be paid; the first offending
                                ' row aborts the whole payment before anything is saved.
                                Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                            End If
                            ' Rows with no receiver, an empty RFC or an RFC other than the first
                            ' row's are rejected, so one payment never covers two receivers.
                            If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If

                            ' An invoice without a receivables policy folio has not been posted
                            ' yet and cannot be paid; the message names the operation id so the
                            ' user can find and post it first.
                            If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))
                            Dim clienteContable As New Client
                            Dim cliente As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            ' A client id of 0 means the invoice carries no specific client, so
                            ' the lookup uses the RFC alone; otherwise the id narrows the lookup
                            ' for that RFC.
                            If clienteid = 0 Then
                                cliente = clienteContable.GetClient(receptor)
                            Else
                                cliente = clienteContable.GetClient(receptor, clienteid)
                            End If

                            ' The accounting account is required because the ledger balance below
                            ' is queried by that account and the invoice folio.
                            If cliente Is Nothing OrElse String.IsNullOrEmpty(cliente.CveCtaContable) Then
                                Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))
                            End If

                            ' The policy object is bound to the invoice's book and uses the global
                            ' ledger connection string; it returns the invoice's open balance in
                            ' the customer account, converted to Double, and a result of 0 later
                            ' makes the invoice total the previous balance.
                            Dim polizabal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL(row.BookId)
                            polizabal.ConnectionString = gSinfConnectionString
                            CantidadDEpagoo = Convert.ToDouble(polizabal.GetSaldoFactura(cliente.CveCtaContable, row.FolioNumber))


                            ' 'PESOS' in any case is normalized to 'MXN' on the row object itself,
                            ' so later comparisons use the code and the caller's list is changed
                            ' too.
                            If String.Compare(row.Moneda, "PESOS", True) = 0 Then
                                row.Moneda = "MXN"
                            End If
                            Dim decimales As Integer = 2
                            decimales = .Decimales(row.Moneda)
                            Docto.Id = 0
                            Docto.IdDocumento = row.UUID
                            Docto.Serie = row.FolioSerie
                            Docto.Folio = row.FolioNumber
                            Docto.MonedaDR = row.Moneda

                            ' The exchange rate is sent only when this invoice's currency differs
                            ' from the first invoice's, which sets the payment currency; otherwise
                            ' the field is empty. IIf evaluates both arms, so row.Paridad is read
                            ' in either case.
                            Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                            Docto.MetodoDePagoDR = row.MetodoPago
                            ' Partiality is the number taken from the matching previous payment
                            ' row, or 1 when there was none or its number was blank.
                            Docto.NumParcialidad = IIf(bandera > 0, bandera, 1)
                            Docto.ImpSaldoAnt = IIf(CantidadDEpagoo = 0, row.TotalImporte, CantidadDEpagoo)
                            ' Previous balance is the ledger balance or, when that is 0, the
                            ' invoice total; a non-MXN invoice with a positive rate is then
                            ' divided by its rate and rounded. Example: ledger balance 18500,
                            ' currency USD, Paridad 18.5 and 2 decimals give 1000.00; with Paridad
                            ' 0 the amount is only rounded.
                            Docto.ImpSaldoAnt = Math.Round(IIf(String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0, Convert.ToDecimal(Docto.ImpSaldoAnt) / row.Paridad, Convert.ToDecimal(Docto.ImpSaldoAnt)), decimales)
                            ' Under PUE the whole previous balance is proposed as paid; for any
                            ' other method the paid amount of the matching previous row is reused,
                            ' or '0' when there was none. IIf mixes the text '0' and numbers,
                            ' which are converted when assigned.
                            Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", IIf(pago > 0, pago, "0"), Docto.ImpSaldoAnt)
                            ' Outstanding balance is previous balance minus paid, rounded to the
                            ' currency's places. Example: 1000.00 − 400.00 gives 600.00, and under
                            ' PUE it is always 0 because paid equals the previous balance.
                            Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)


                            DoctoRelacionadoList.Add(Docto)
                        Next
                        ' Documents go to the form first, then the payment header is filled from
                        ' the first invoice's form of payment, currency and rate.
                        .SetDocuments(DoctoRelacionadoList)
                        .Pago.Id = 0
                        ' Payment date is the current local time in the CFDI date-time pattern,
                        ' with no time zone.
                        .Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                        .Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                        .Pago.MonedaP = OperacionList.Item(0).Moneda
                        ' MXN payments carry an empty exchange rate and any other currency uses
                        ' the first invoice's rate, with no check of the configured CFDI version.
                        .Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                        ' Transfer and payment-chain fields all start empty for the new payment
                        ' header.
                        .Pago.NumOperacion = ""
                        .Pago.RfcEmisorCtaOrd = ""
                        .Pago.CtaOrdenante = ""
                        .Pago.RfcEmisorCtaBen = ""
                        .Pago.TipoCadPago = ""
                        .Pago.CertPago = ""
                        .Pago.CadPago = ""
                        .Pago.SelloPago = ""
                        .Pago.RFC = receptor
                        ' The account stored for payment IDP is shown. The account box and the
                        ' ImpPagado column are then locked, so a re-stamp keeps the original
                        ' account and the paid amounts computed above.
                        cuentaPago = RecepcionPagosBal.CuentaPago(IDP)
                        .CuentaPagoButtonEdit.Text = cuentaPago.ToString
                        .CuentaPagoButtonEdit.Enabled = False
                        .DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False

                        'Se pone el nombre de la razon social
                        .RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial


                        ' Everything below runs only when the dialog returns OK; cancelling
                        ' returns False with nothing created, stamped or saved.
                        If .ShowDialog() = DialogResult.OK Then

                            Dim pagolist As New List(Of CLS_Pago)
                            ' The edited header, including the documents the user left in the
                            ' grid, is wrapped in a one-item list because the converter and the
                            ' save call work on lists.
                            pagolist.Add(.Pago)

                            LineasColumns = .UUIDRelacionado

                            ' The operation is built from the first invoice's issue postal code,
                            ' receiver RFC and name, residence and foreign tax id, plus the
                            ' related UUID from the dialog.
                            OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib, LineasColumns)

                            ' A non-zero client id from the first invoice is copied onto the new
                            ' operation so the payment stays tied to that client record.
                            If clienteid > 0 Then
                                OperacionPago.IDCliente = clienteid
                            End If
                            ' The complement saved under IDP identifies the voucher, by id and
                            ' book, of the payment that was stamped before.
                            Dim ComplementoPago = New CLS_RecepcionPagosBAL().GetComplementoByNumDoc(IDP)
                            'Buscando el Folio del comprobante
                            Dim ComprobanteBAL As New CLS_ComprobanteBAL
                            Dim Comprobante As New CLS_ComprobanteInfo
                            Dim ComprobanteTimbrado As New CLS_ComprobanteInfo
                            ' Id and book are set on a blank voucher only to load the stored one,
                            ' whose folio number is then reused for the new operation.
                            Comprobante.Id = ComplementoPago.ComprobanteId

                            Comprobante.ComprobanteBookId = ComplementoPago.ComprobanteBookId
                            Comprobante = ComprobanteBAL.GetComprobante(Comprobante)
                            OperacionPago.FolioNumber = Comprobante.FolioNumber

                            Dim OperacionDAO As New CLS_OperacionDAO
                            Dim SerieB As New CLS_SerieBAL
                            ' The stored voucher's series is resolved to a series record; together
                            ' with the reused folio it finds the existing operation, whose id the
                            ' new operation takes, so no new operation number is drawn.
                            Dim Serie As CLS_SerieInfo = SerieB.GetSeriesBySerie(Comprobante.FolioSeries)

                            Dim OperaCreada As CLS_OperacionInfo = OperacionDAO.GetOperacionBySerieFolioOper(Serie, OperacionPago)
                            OperacionPago.Id = OperaCreada.Id
                            ' Stamping uses the operation id just found. The stamped voucher then
                            ' takes its OperationType from the series before it is saved.
                            ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist))
                            ComprobanteTimbrado.OperationType = Serie.OperationType


                            ' The voucher is saved before the link is updated, so UpdatePagoGen
                            ' can point payment IDP at the new voucher id, its book and the
                            ' operation id.
                            ComprobanteBAL.Save(ComprobanteTimbrado)

                            If Not ComprobanteTimbrado Is Nothing Then
                                RecepcionPagosBal.UpdatePagoGen(IDP, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)
                            End If
                            ' Flag is set only after saving and relinking, so any exception above
                            ' leaves the result False.
                            Flag = True
                        End If
                    Else
                        Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                    End If

                End With
            End Using
        Catch ex As Exception
            ' Validation and stamping errors end here and are only shown to the user; nothing is
            ' rethrown.
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message))
        End Try
        Return Flag
    End Function



    ''' <summary>
    ''' Main payment flow. It validates the invoices and derives each related document from
    ''' non-cancelled earlier payments and, unless a flag file disables it, from the ledger balance.
    ''' After the dialog it creates the payment operation, stamps it for the configured CFDI
    ''' version, saves payment and operation and links them. It may then post the accounting entry
    ''' and mail the receivers. It returns True only after every step; False on cancel, on a folio
    ''' that already has a UUID, or on any error.
    ''' </summary>
    Public Function GenerarPago(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional ByVal OmitirSplash As Boolean = False, Optional IDP As Integer = 0, Optional ByVal SeEnviaAlGenerar As Boolean = False, Optional ByVal SucursalId As String = "") As Boolean
        Dim Flag As Boolean

        Try
            Dim ERROR_s As String = String.Empty
            ' Status messages are shown on the optional bar item and repainted at once, so the
            ' user sees progress while the steps below hold the UI thread.
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            SetProgramMessage("Abriendo la edición del pago...")
            If Not OmitirSplash Then
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            End If
            ' The dialog is created inside Using, so it is disposed on every exit path: normal
            ' end, Exit Function or exception.
            Using xFEC1120010 As New xFEC1120010
                With xFEC1120010
                    .RibbonPageGroupHerramientas.Visible = True 'Aqui se hizo visible el boton de herramientas 
                    .LayoutControlItemrelacionado.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    .LayoutControlItemUUIDRel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL
                    Dim SucursalBAL As New CLS_SucursalBAL
                    Dim SurListaSucursal As New List(Of CLS_SurcursalInfo)

                    ' An empty list throws in the Else branch and the error is only shown.
                    If OperacionList.Count > 0 Then
                        If OperacionList.Contains(Nothing) Then
                            Throw New Exception("Se selecciono al menos un Pago.")
                        End If
                        Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
                        Dim pago = 0.0
                        ' The first invoice's RFC and client id govern the whole payment; every
                        ' row is checked against the RFC, and the client id drives each lookup.
                        Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                        Dim clienteid As Integer = OperacionList.Item(0).IDCliente

                        .Monedas = New CLS_CFDIMonedaBAL().GetMonedas

                        ' CClientes collects receiver e-mails for the optional mailing at the end;
                        ' CantidadDep collects the previous balances that the dialog receives as
                        ' ImpSaldoAntList.
                        Dim CClientes As New List(Of String)
                        Dim CantidadDep As New List(Of String)
                        ' TableAux is recreated before any row is added, so only this call's
                        ' invoices reach the policy generator.
                        createTableAuxPago()
                        Dim clienteContable As New Client
                        Dim cuentacontable As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        ' The operation business object is created once and used after stamping,
                        ' both to save the operation and to store its policy folio.
                        Dim operacionBAL As New CLS_OperacionBAL
                        For Each row As CLS_OperacionInfo In OperacionList
                            Dim Docto As New CLS_DoctoRelacionado

                            ' The invoice is added to TableAux before its checks run; if a check
                            ' throws, the whole call stops, so the partly filled table is never
                            ' posted.
                            AddFactAux(row) 'Llenando la tabla auxiliar con la Factura
                            Dim parcialidad As Integer = 0
                            Dim CantidadDEpago As Double = 0
                            Dim cantidadDeppago As Double = 0
                            Dim bal As New CLS_ComprobanteBAL
                            'VALIDACIONES
                            If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                                Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                            End If

                            If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If

                            If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                            ' Earlier payment rows for this UUID. A row counts only if its
                            ' complement has a stamped voucher (positive id and book) that is not
                            ' cancelled.
                            Dim Documen = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                            Dim PagoActual As Double = 0
                            Dim ParcialidadActual As Integer = 0
                            If Documen.Count > 0 Then

                                ' numParcialidades counts the live earlier payments; PagoActual
                                ' and ParcialidadActual keep the values of the last live row
                                ' found.
                                Dim numParcialidades As Integer = 0
                                For Each Doc In Documen
                                    Dim Comp = RecepcionPagosBal.GetComplementoByNumDoc(Doc.OperacionId)
                                    If Not Comp Is Nothing Then
                                        ' Complements without a stamped voucher are skipped, and
                                        ' so are cancelled vouchers, so a cancelled payment
                                        ' neither adds a partiality nor sets the proposed balance.
                                        If Comp.ComprobanteId > 0 AndAlso Comp.ComprobanteBookId > 0 Then

                                            If Not bal.GetComprobanteByBookIdNum_Doc(Comp.ComprobanteId, Comp.ComprobanteBookId).IsCancelled Then
                                                numParcialidades = numParcialidades + 1
                                                ' The last counted row wins: its outstanding balance
                                                ' becomes the proposed previous balance and its
                                                ' partiality number the base for the next one.
                                                PagoActual = Doc.ImpSaldoInsoluto
                                                ParcialidadActual = Doc.NumParcialidad
                                            End If
                                        End If
                                    End If

                                Next

                                ' Partiality is the count of live earlier payments plus one,
                                ' replaced by the last live row's number plus one when that number
                                ' is positive. Example: rows numbered 1, 2 and 3 with row 3
                                ' cancelled give count 2 and last number 2, so this payment is
                                ' partiality 3; live rows without numbers give count + 1.
                                parcialidad = numParcialidades + 1

                                parcialidad = IIf(ParcialidadActual > 0, ParcialidadActual + 1, parcialidad)

                                CantidadDEpago = PagoActual
                                ' The last earlier row, cancelled or not, gives the smaller of its
                                ' paid amount and its outstanding balance; for example paid 500
                                ' and outstanding 300 give 300. This value only adds to the
                                ' running pago total.
                                cantidadDeppago = IIf(Documen.Last().ImpPagado > Documen.Last().ImpSaldoInsoluto, Documen.Last().ImpSaldoInsoluto, Documen.Last().ImpPagado)

                            End If
                            'Buscando al cliente
                            If clienteid = 0 Then
                                ' The same lookup runs for every row; because RFC and client id
                                ' are shared, each pass yields the same client, and the last
                                ' result is used after the loop.
                                cuentacontable = clienteContable.GetClient(receptor)
                            Else
                                cuentacontable = clienteContable.GetClient(receptor, clienteid)
                            End If


                            ' Under CFDI 4.0 the receiver's tax regime is mandatory, so a client
                            ' without one is rejected before the account check; under 3.3 only the
                            ' account is required.
                            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.RegimenFiscalReceptor) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurado el régimen fiscal.", receptor))
                            End If

                            ' The account key is required even when the ledger query below is
                            ' turned off.
                            If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))

                            Dim ConsultarSaldoPoliza As Boolean = False

                            Try


                                ' A file named SALDODEFACTURASINPOLIZAS.TXT in the current working
                                ' directory turns off the ledger query, and the balance from
                                ' earlier payments stays (a 0 there falls back to the invoice
                                ' total). If the existence check throws, the flag keeps its
                                ' initial False, so the query is also skipped.
                                ConsultarSaldoPoliza = Not File.Exists(String.Format("{0}\SALDODEFACTURASINPOLIZAS.TXT", Environment.CurrentDirectory))

                            Catch ex As Exception
                            End Try

                            If ConsultarSaldoPoliza Then
                                Dim polizabal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL(row.BookId)
                                polizabal.ConnectionString = gSinfConnectionString
                                ' This overload also passes the invoice series, so the balance is
                                ' matched on series and folio. Its result replaces the
                                ' earlier-payment balance even when it is 0, which then falls back
                                ' to the invoice total.
                                CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioSerie, row.FolioNumber))
                            End If

                            ' The running pago total adds the last row's capped paid amount, or
                            ' the invoice total when that is 0.
                            pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                            ' An empty currency is also treated as MXN. The first row is
                            ' normalized in its own pass before any later row is compared with it,
                            ' so the exchange-rate tests below compare normalized codes.
                            If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"


                            Dim decimales As Integer = 2
                            ' Decimal places come from the form for the already normalized
                            ' currency, so 'PESOS' is looked up as MXN.
                            decimales = .Decimales(row.Moneda)
                            ' Unlike the other flows, the document keeps the invoice's operation
                            ' id instead of 0.
                            Docto.Id = row.Id
                            Docto.IdDocumento = row.UUID
                            Docto.Serie = row.FolioSerie
                            Docto.Folio = row.FolioNumber
                            Docto.MonedaDR = row.Moneda
                            ' For the same currency, CFDI 4.0 needs an explicit rate of '1' while
                            ' 3.3 leaves it empty; a different currency uses the invoice's rate in
                            ' both versions. Any other version leaves TipoCambioDR unset.
                            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "1")
                            ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                            End If

                            ' The invoice's own rate is also kept apart from the CFDI field, so it
                            ' is available even when TipoCambioDR is blank.
                            Docto.TipoCambioFactura = row.Paridad
                            Docto.MetodoDePagoDR = row.MetodoPago
                            ' With no earlier payments (parcialidad 0) a non-PUE invoice gets
                            ' partiality '1' and a PUE invoice an empty value; otherwise the
                            ' computed number is used as text.
                            Docto.NumParcialidad = IIf(parcialidad = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidad.ToString)
                            ' The previous balance falls back to the invoice total only when
                            ' neither the ledger nor earlier payments gave a non-zero balance.
                            Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)

                            ' Example: a USD invoice whose balance of 23000 is known in pesos,
                            ' with rate 20, gives 1150.00; MXN, or a rate of 0 or less, only
                            ' rounds. Decimal.Divide keeps the division in decimal arithmetic
                            ' before rounding.
                            If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then

                                Docto.ImpSaldoAnt = Math.Round(Decimal.Divide(Convert.ToDecimal(Docto.ImpSaldoAnt), row.Paridad), decimales)
                            Else

                                Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                            End If


                            ' Non-PUE invoices start with '0' paid so the amount is entered in the
                            ' dialog; PUE invoices are proposed as fully paid, which makes the
                            ' outstanding balance 0.
                            Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)

                            Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)


                            DoctoRelacionadoList.Add(Docto)

                            ' Previous balances are collected in row order, parallel to the
                            ' documents, for the dialog's ImpSaldoAntList.
                            If Not String.IsNullOrEmpty(Docto.ImpSaldoAnt) Then
                                CantidadDep.Add(Docto.ImpSaldoAnt)
                            End If
                            ' Only non-empty addresses are kept here; each one is trimmed and
                            ' validated just before sending.
                            If Not String.IsNullOrEmpty(row.Receptor.Email) Then
                                CClientes.Add(row.Receptor.Email)
                            End If
                        Next
                        ' Besides the documents, the form receives the whole invoice list and,
                        ' further down, the first invoice's issue branch name and postal code.
                        .OperacionListPropina = OperacionList
                        .SetDocuments(DoctoRelacionadoList)
                        .Pago.Id = 0
                        .Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                        .Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                        .Pago.MonedaP = OperacionList.Item(0).Moneda
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            .Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "1", OperacionList.Item(0).Paridad)
                        ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            .Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                        End If
                        .Pago.NumOperacion = ""
                        .Pago.RfcEmisorCtaOrd = ""
                        .Pago.CtaOrdenante = ""
                        .Pago.RfcEmisorCtaBen = ""
                        .Pago.TipoCadPago = ""
                        .Pago.CertPago = ""
                        .Pago.CadPago = ""
                        .Pago.SelloPago = ""
                        .Pago.RFC = receptor
                        ' The business name shown is the accounting client's from the last loop
                        ' pass, not the name stored on the invoice.
                        .RazonSocialTextEdit.Text = cuentacontable.RazonSocial
                        .CodigoPostalSucursal = OperacionList.Item(0).ExpedidoEn.CodigoPostal
                        .NombreSucursal = OperacionList.Item(0).ExpedidoEn.Nombre


                        ' The account box starts with the configured default payment account, and
                        ' the user may change it in this flow.
                        .CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)
                        .ImpSaldoAntList = CantidadDep
                        ' The wait form is closed before the modal dialog and reopened after OK,
                        ' so it never covers the dialog.
                        If Not OmitirSplash AndAlso SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If
                        If .ShowDialog() = DialogResult.OK Then
                            If Not OmitirSplash AndAlso Not SplashScreenManager1.IsSplashFormVisible Then
                                SplashScreenManager1.ShowWaitForm()
                            End If
                            ' The accepted header is wrapped in a one-item list for the converters
                            ' and the save call.
                            Dim pagolist As New List(Of CLS_Pago)
                            pagolist.Add(.Pago)

                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                            ' Residence and foreign tax id typed in the dialog fill only what the
                            ' first invoice lacks; values already on the invoice are kept.
                            If String.IsNullOrEmpty(OperacionList.Item(0).ResidenciaFiscal) Then OperacionList.Item(0).ResidenciaFiscal = .ResidenciaFiscalButtonEdit.EditValue
                            If String.IsNullOrEmpty(OperacionList.Item(0).NumRegIdTrib) Then OperacionList.Item(0).NumRegIdTrib = .NumRegIdTextEdit.EditValue

                            ' The first invoice's receiver name, postal code and tax regime are
                            ' replaced by the accounting client's, so the stamped payment carries
                            ' ledger data. These are changes to the object in the caller's list.
                            OperacionList.Item(0).Receptor.RazonSocial = cuentacontable.RazonSocial
                            OperacionList.Item(0).Receptor.DomicilioFical.CodigoPostal = cuentacontable.CodigoPostal
                            OperacionList.Item(0).Receptor.RegimenFiscalReceptor = cuentacontable.RegimenFiscalReceptor

                            'Cambiamos el Codigo postal de expedición para que sea el de sucursal
                            Dim ComplementoSucursal As New CLS_SurcursalInfo

                            'Se pasa el valor de la sucursal info al codigo postal 
                            ComplementoSucursal = .S_SucursalInfo
                            ' S_SucursalInfo is read without a Nothing check, so the dialog must
                            ' supply a branch whenever it returns OK.
                            OperacionList.Item(0).ExpedidoEn.CodigoPostal = ComplementoSucursal.CodigoPostal
                            'Envio el UUIDRelacionado
                            OperacionList.Item(0).UUIDCFDIRelacionado = .UUIDRelacionado


                            ' The payment operation is built from the first invoice after the
                            ' overrides above, including the related UUID copied onto it.
                            OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0), "", "")

                            ' A non-zero client id from the first invoice is copied onto the new
                            ' operation.
                            If clienteid > 0 Then
                                OperacionPago.IDCliente = clienteid
                            End If

                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                            ' Stays Nothing unless one of the two version branches below stamps,
                            ' so an unsupported version is caught by the check that follows them.
                            Dim ComprobanteTimbrado As CLS_ComprobanteInfo = Nothing

                            ' CFDI 3.3 stamps through ConvertPagotoCFDPago and raises errors
                            ' directly; only the 4.0 path below handles a specific failure.
                            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist))
                            End If

                            If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                Try

                                    ' CFDI 4.0 stamps through ConvertPagotoCFDPago40.
                                    ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago40(pagolist))
                                Catch ex As Exception
                                    ' A 4.0 stamp refused because the folio already has a UUID
                                    ' goes to the import form with the operation and message, and
                                    ' the method returns False with no payment saved. Any other
                                    ' stamping error is rethrown to the outer handler.
                                    If ex.Message.Contains("no puede timbrarse debido a que ya existe un UUID para ese folio.") Then
                                        Dim form As New xFEC500110
                                        form.ImportacionComprobante(OperacionPago, ex.Message)
                                        Flag = False
                                        Exit Function
                                    End If
                                    Throw
                                End Try
                            End If

                            ' Reached with Nothing only when no version branch stamped, so the
                            ' flow stops before anything is saved.
                            If ComprobanteTimbrado Is Nothing Then Throw New Exception("No se pudo timbrar el pago.")
                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                            ' The payment is saved with the operation id that CreateOperacionPago
                            ' assigned; Save returns the new payment id that the link and the
                            ' e-mail use.
                            .Pago.OperacionId = OperacionPago.Id
                            pagolist.Item(0).Id = RecepcionPagosBal.Save(pagolist)

                            ' After the payment is saved, the operation takes the id and book
                            ' assigned by stamping and is saved again under them.
                            OperacionPago.Id = ComprobanteTimbrado.OperationId
                            OperacionPago.BookId = ComprobanteTimbrado.OperationBookId
                            operacionBAL.Save(OperacionPago)


                            ' Records the voucher id, voucher book and operation id against the
                            ' saved payment id.
                            RecepcionPagosBal.UpdatePagoGen(pagolist.Item(0).Id, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)

                            ' Automatic posting runs only when enabled and when the stamp date is
                            ' not before the first day of the working period stored in the project
                            ' variables MesProceso and AnioProceso. Example: with working month 6,
                            ' a payment stamped in month 5 of that year is not posted, while one
                            ' stamped in month 6 or later is.
                            If gGeneralConfig.CxCContabilizaAutomatica Then
                                Dim ProjectVariableBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
                                Dim mes As Object = ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso").NumeroValue
                                Dim ano As Object = ProjectVariableBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso").NumeroValue
                                Dim fechaTrabajo As New Date(ano, mes, 1)
                                ' The two variables are Objects passed straight to the Date
                                ' constructor, so they are converted at run time; the period start
                                ' is day 1 of that month.
                                If fechaTrabajo <= ComprobanteTimbrado.FechaTimbrado Then

                                    ' ProcesoPagosAldevia forces process 1 into the shared
                                    ' gGeneralConfig in memory, so later calls in the same
                                    ' session see it as well.
                                    If ProcesoPagosAldevia() Then

                                        gGeneralConfig.idCxCProcesoDeContabilizacion = 1

                                    End If
                                    ' Papaya and Aldevia post through the same call with
                                    ' TableAux, and DorlaTix through its own call. Any
                                    ' other value posts nothing and cxcFolioPoliza stays as it
                                    ' was.
                                    Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                        ' Papaya and Aldevia pass the edited header, the client id
                                        ' and the stamp date, with TableAux supplying this call's
                                        ' invoices.
                                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCXCProcesoDeContabilizacion.Papaya
                                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(.Pago, False, clienteid, TableAux, ComprobanteTimbrado.FechaTimbrado)

                                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCXCProcesoDeContabilizacion.Aldevia
                                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(.Pago, False, clienteid, TableAux, ComprobanteTimbrado.FechaTimbrado)
                                            ' Only the Aldevia case writes a marker line to the
                                            ' event log.
                                            CLS_EventLog.AppendToLogFile("ASIENTO ALDEVIA")
                                        Case LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCXCProcesoDeContabilizacion.DorlaTix
                                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                            ' DorlaTix receives the header and client id but
                                            ' neither TableAux nor the stamp date.
                                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_DorlaTix(.Pago, False, clienteid)

                                    End Select

                                End If
                            End If

                            ' The policy folio is stored only when posting returned one, so
                            ' skipped or empty postings leave the operation record unchanged.
                            If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then operacionBAL.UpdateFolioPolizaCXC(OperacionPago)

                            ' Mailing is opt-in and happens after all saving and posting, so a
                            ' mail error is reported as a failure although the payment already
                            ' exists.
                            If SeEnviaAlGenerar Then
                                '///////////////////////////////Parte del correo///////////////////////
                                Dim emails As String = ""
                                For Each email As String In CClientes
                                    ' Addresses are trimmed and validated, and the valid ones are
                                    ' joined with ';'. Example: valid A and C around an invalid B
                                    ' give 'A;C'. If none is valid, nothing is sent.
                                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(email.Trim()) Then
                                        emails += IIf(String.IsNullOrEmpty(emails), email.Trim(), String.Format(";{0}", email.Trim()))
                                    End If
                                Next
                                If Not String.IsNullOrEmpty(emails) Then
                                    ' The mail is addressed by the saved payment id, not by the
                                    ' operation.
                                    RecepcionPagosBal.EnvioCorreoPago(pagolist.Item(0).Id, emails)
                                End If
                            End If
                            ' Set only as the last step, so any exception above returns False.
                            Flag = True
                        End If
                    Else
                        Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                    End If
                End With
            End Using


        Catch ex As Exception
            ' The wait form is closed only if this method may have opened it and it is still
            ' showing; the short-circuit checks let callers with OmitirSplash True leave the
            ' manager unset.
            If Not OmitirSplash AndAlso SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Variant that always shows the wait form, ignoring OmitirSplash, and stamps with the 3.3
    ''' converter only. Posting always uses GenerarPolizaPago_Aldevia.
    ''' </summary>
    Public Function GenerarPago_Aldevia(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional ByVal OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Dim Flag As Boolean

        Try

            ' The wait form is used unconditionally below, unlike GenerarPago.
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            SetProgramMessage("Abriendo la edición del pago...")
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            Using xFEC1120010 As New xFEC1120010
                Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL

                ' Same entry checks as the other flows: an empty list or a Nothing row ends in an
                ' error message.
                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If
                    Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
                    Dim pago = 0.0
                    Dim receptor As String = OperacionList.Item(0).Receptor.Rfc

                    xFEC1120010.Monedas = New CLS_CFDIMonedaBAL().GetMonedas

                    For Each row As CLS_OperacionInfo In OperacionList
                        'Buscando todos los documentos relacionados con el UUID
                        Dim DocumentosRelacionados As New List(Of CLS_DoctoRelacionado)
                        Dim Docto As New CLS_DoctoRelacionado

                        Dim parcialidades As Integer = 0
                        Dim CantidadDEpago As Double = 0
                        Dim cantidadDeppago As Double = 0
                        'VALIDACIONES
                        If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        End If

                        If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                            Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                        End If

                        If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                        DocumentosRelacionados = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                        If DocumentosRelacionados.Count > 0 Then
                            ' Partiality here is simply the number of earlier payment rows plus
                            ' one, cancelled ones included; two earlier rows give partiality 3.
                            ' The last row's outstanding balance is proposed first but is replaced
                            ' by the ledger balance below.
                            parcialidades = DocumentosRelacionados.Count + 1
                            CantidadDEpago = DocumentosRelacionados.Last().ImpSaldoInsoluto
                            cantidadDeppago = IIf(DocumentosRelacionados.Last().ImpPagado > DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpPagado)
                        End If


                        Dim cliente As New Client
                        ' The client is looked up by RFC only; the first invoice's client id is
                        ' not used in this method.
                        Dim cuentacontable As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = cliente.GetClient(receptor)
                        If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))


                        Dim polizabal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL(row.BookId)
                        polizabal.ConnectionString = gSinfConnectionString
                        ' The ledger balance always replaces the earlier-payment value here,
                        ' matched on account and folio without the series; 0 falls back to the
                        ' invoice total.
                        CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioNumber)) 'saldo real

                        ' Adds the last row's capped paid amount, or the invoice total, to the
                        ' running pago total.
                        pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                        If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"

                        Dim decimales As Integer = 2
                        decimales = xFEC1120010.Decimales(row.Moneda)
                        Docto.Id = 0
                        Docto.IdDocumento = row.UUID
                        Docto.Serie = row.FolioSerie
                        Docto.Folio = row.FolioNumber
                        Docto.MonedaDR = row.Moneda
                        ' Same-currency documents get an empty exchange rate whatever the
                        ' configured version.
                        Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                        Docto.MetodoDePagoDR = row.MetodoPago
                        Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)
                        ' The previous balance is rounded but never divided by the exchange rate
                        ' in this flow. Example: 23000 on a USD invoice with rate 20 stays
                        ' 23000.00.
                        Docto.ImpSaldoAnt = Math.Round(IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago), decimales)
                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)

                        DoctoRelacionadoList.Add(Docto)
                    Next
                    xFEC1120010.SetDocuments(DoctoRelacionadoList)
                    xFEC1120010.Pago.Id = 0
                    xFEC1120010.Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                    xFEC1120010.Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                    xFEC1120010.Pago.MonedaP = OperacionList.Item(0).Moneda
                    xFEC1120010.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                    xFEC1120010.Pago.NumOperacion = ""
                    xFEC1120010.Pago.RfcEmisorCtaOrd = ""
                    xFEC1120010.Pago.CtaOrdenante = ""
                    xFEC1120010.Pago.RfcEmisorCtaBen = ""
                    xFEC1120010.Pago.TipoCadPago = ""
                    xFEC1120010.Pago.CertPago = ""
                    xFEC1120010.Pago.CadPago = ""
                    xFEC1120010.Pago.SelloPago = ""
                    xFEC1120010.Pago.RFC = receptor

                    'Se pone el nombre de la razon social
                    xFEC1120010.RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial

                    xFEC1120010.CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    ' As in GenerarPago, the wait form is closed before the dialog and reopened on
                    ' OK.
                    If xFEC1120010.ShowDialog() = DialogResult.OK Then
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        Dim pagolist As New List(Of CLS_Pago)
                        pagolist.Add(xFEC1120010.Pago)


                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        ' The operation uses the first invoice's postal code, receiver and
                        ' foreign-tax data as stored; the dialog's residence values and the branch
                        ' are not applied.
                        OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib)

                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

                        ' Stamping happens before the payment is saved; if it throws, the payment
                        ' and operation are not saved.
                        Dim ComprobanteTimbrado As CLS_ComprobanteInfo = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist))
                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        ' The payment is saved with the operation id from CreateOperacionPago,
                        ' before the operation takes the stamped voucher's id and book.
                        xFEC1120010.Pago.OperacionId = OperacionPago.Id
                        pagolist.Item(0).Id = RecepcionPagosBal.Save(pagolist)

                        Dim operbal As New CLS_OperacionBAL
                        OperacionPago.Id = ComprobanteTimbrado.OperationId
                        OperacionPago.BookId = ComprobanteTimbrado.OperationBookId
                        operbal.Save(OperacionPago)

                        ' The link is written only when stamping returned a voucher; the operation
                        ' has already been saved from that voucher's fields.
                        If Not ComprobanteTimbrado Is Nothing Then
                            RecepcionPagosBal.UpdatePagoGen(pagolist.Item(0).Id, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                        ' Posting runs for every accepted payment, with no working-period check
                        ' and no auxiliary table.
                        OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_Aldevia(xFEC1120010.Pago)

                        If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then operbal.UpdateFolioPolizaCXC(OperacionPago)
                        Flag = True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using
        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPago_Aldevia: {0}", ex.Message))
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Shows the xFEC1120010gsm form and adapts the balance lookup and the posting to
    ''' idCxCProcesoDeContabilizacion. Process 0 uses the client account found by RFC. Process 2
    ''' uses CLS_ContabilizaBAL, with a separate account for USD invoices. Other processes keep the
    ''' balance of earlier payments. Stamping always goes through ConvertPagotoCFDPago, and
    ''' OmitirSplash suppresses the wait form as in GenerarPago.
    ''' </summary>
    Public Function GenerarPagoGSM_copiaFrm(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional ByVal OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Dim Flag As Boolean

        Try

            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            SetProgramMessage("Abriendo la edición del pago...")
            If Not OmitirSplash Then
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            End If
            ' The form is created in Using, so it is disposed however the method ends.
            Using xFEC1120010gsm As New xFEC1120010gsm
                Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL

                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If
                    Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
                    Dim pago = 0.0
                    Dim receptor As String = OperacionList.Item(0).Receptor.Rfc

                    xFEC1120010gsm.Monedas = New CLS_CFDIMonedaBAL().GetMonedas

                    For Each row As CLS_OperacionInfo In OperacionList
                        'Buscando todos los documentos relacionados con el UUID
                        Dim DocumentosRelacionados As New List(Of CLS_DoctoRelacionado)
                        Dim Docto As New CLS_DoctoRelacionado

                        Dim parcialidades As Integer = 0
                        Dim CantidadDEpago As Double = 0
                        Dim cantidadDeppago As Double = 0
                        Dim bal As New CLS_ComprobanteBAL
                        'VALIDACIONES
                        If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        End If

                        If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                            Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                        End If

                        If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                        DocumentosRelacionados = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                        If DocumentosRelacionados.Count > 0 Then

                            Dim numParcialidades As Integer = 0
                            ' Only live stamped complements are counted, but the proposed balance
                            ' and paid amount still come from the last row whatever its status.
                            For Each doc In DocumentosRelacionados
                                Dim Comprobantess As New CLS_ComprobanteInfo
                                Dim Complpago As New CLS_Pago

                                Complpago = RecepcionPagosBal.GetComplementoByNumDoc(doc.OperacionId)
                                If Not Complpago Is Nothing Then

                                    If Complpago.ComprobanteId > 0 AndAlso Complpago.ComprobanteBookId > 0 Then
                                        If Not bal.GetComprobanteByBookIdNum_Doc(Complpago.ComprobanteId, Complpago.ComprobanteBookId).IsCancelled Then
                                            numParcialidades = numParcialidades + 1
                                        End If
                                    End If
                                End If

                            Next

                            ' Example: earlier rows 1 and 2 with row 2 cancelled give partiality
                            ' 2, while the proposed balance is still row 2's outstanding amount.
                            parcialidades = numParcialidades + 1
                            CantidadDEpago = DocumentosRelacionados.Last().ImpSaldoInsoluto
                            cantidadDeppago = IIf(DocumentosRelacionados.Last().ImpPagado > DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpPagado)
                        End If


                        Dim cliente As New Client
                        ' The client is found by RFC alone; process 2 replaces it below with a
                        ' lookup that also uses the trade name.
                        Dim cuentacontable As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = cliente.GetClient(receptor)

                        Dim polizabal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL(row.BookId)
                        polizabal.ConnectionString = gSinfConnectionString
                        ' Process 0 requires the client account and takes the ledger balance on
                        ' it, matched on folio only.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                            If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then
                                Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))
                            End If
                            CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioNumber)) 'saldo real
                        End If

                        ' Process 2 takes the client that CLS_ContabilizaBAL finds for the RFC and
                        ' the first invoice's trade name. MXN invoices are queried on that
                        ' client's account, and USD invoices on the foreign-currency account
                        ' returned for its RFC and trade name. Any other currency keeps the
                        ' earlier-payment balance.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                            cuentacontable = Nothing
                            Dim nCliente As New CLS_ContabilizaBAL
                            cuentacontable = nCliente.GetClient(receptor, OperacionList.Item(0).Receptor.NombreComercial)
                            If row.Moneda = "MXN" Then
                                CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioNumber)) 'saldo real
                            End If
                            If row.Moneda = "USD" Then
                                Dim cuentausd As String = nCliente.ObtenClienteCveCtaContableMonedaExtranjera(cuentacontable.RFC, cuentacontable.NombreComercial)
                                CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentausd, row.FolioNumber)) 'saldo real
                            End If
                        End If

                        pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                        If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"

                        Dim decimales As Integer = 2
                        decimales = xFEC1120010gsm.Decimales(row.Moneda)
                        Docto.Id = 0
                        Docto.IdDocumento = row.UUID
                        Docto.Serie = row.FolioSerie
                        Docto.Folio = row.FolioNumber
                        Docto.MonedaDR = row.Moneda
                        Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                        Docto.TipoCambioFactura = row.Paridad
                        Docto.MetodoDePagoDR = row.MetodoPago
                        Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)
                        Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)

                        ' Only process 0 converts the balance by the exchange rate; process 2
                        ' rounds it in both branches without dividing, and other processes leave
                        ' it unrounded. Example: 23000 on a USD invoice at rate 20 gives 1150.00
                        ' under process 0 and 23000.00 under process 2.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Papaya
                            If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then
                                Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) / row.Paridad, decimales)
                            Else
                                Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                            End If
                        End If

                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then 'SORDO PRIVIRIO 
                            If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then
                                Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)

                            Else
                                Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                            End If
                        End If
                        ' Non-PUE invoices start with '0' paid; PUE invoices are fully paid,
                        ' leaving 0 outstanding.
                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)

                        DoctoRelacionadoList.Add(Docto)
                    Next

                    ' The form receives the full invoice list as well as the documents.
                    xFEC1120010gsm.OperacionListPropina = OperacionList
                    xFEC1120010gsm.SetDocuments(DoctoRelacionadoList)
                    xFEC1120010gsm.Pago.Id = 0
                    xFEC1120010gsm.Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                    xFEC1120010gsm.Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                    xFEC1120010gsm.Pago.MonedaP = OperacionList.Item(0).Moneda
                    xFEC1120010gsm.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)

                    xFEC1120010gsm.Pago.NumOperacion = ""
                    xFEC1120010gsm.Pago.RfcEmisorCtaOrd = ""
                    xFEC1120010gsm.Pago.CtaOrdenante = ""
                    xFEC1120010gsm.Pago.RfcEmisorCtaBen = ""
                    xFEC1120010gsm.Pago.TipoCadPago = ""
                    xFEC1120010gsm.Pago.CertPago = ""
                    xFEC1120010gsm.Pago.CadPago = ""
                    xFEC1120010gsm.Pago.SelloPago = ""
                    xFEC1120010gsm.Pago.RFC = receptor

                    'Se pone el nombre de la razon social
                    xFEC1120010gsm.RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial

                    ' The account box starts with the configured default payment account.
                    xFEC1120010gsm.CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)

                    If Not OmitirSplash AndAlso SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    ' Steps after this run only on OK; cancelling returns False with nothing
                    ' saved.
                    If xFEC1120010gsm.ShowDialog() = DialogResult.OK Then
                        If Not OmitirSplash AndAlso Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        Dim pagolist As New List(Of CLS_Pago)
                        pagolist.Add(xFEC1120010gsm.Pago)

                        If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        ' Residence data from the dialog fills only gaps on the first invoice; the
                        ' receiver data is not replaced by the accounting client's here.
                        If String.IsNullOrEmpty(OperacionList.Item(0).ResidenciaFiscal) Then OperacionList.Item(0).ResidenciaFiscal = xFEC1120010gsm.ResidenciaFiscalButtonEdit.EditValue
                        If String.IsNullOrEmpty(OperacionList.Item(0).NumRegIdTrib) Then OperacionList.Item(0).NumRegIdTrib = xFEC1120010gsm.NumRegIdTextEdit.EditValue
                        ' The operation is built from the first invoice's postal code, receiver
                        ' and foreign-tax data; no related UUID or branch is applied.
                        OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib)

                        If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        ' Stamping always uses ConvertPagotoCFDPago regardless of the configured
                        ' version.
                        Dim ComprobanteTimbrado As CLS_ComprobanteInfo = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist))
                        If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        xFEC1120010gsm.Pago.OperacionId = OperacionPago.Id
                        pagolist.Item(0).Id = RecepcionPagosBal.Save(pagolist)

                        Dim operbal As New CLS_OperacionBAL
                        OperacionPago.Id = ComprobanteTimbrado.OperationId
                        OperacionPago.BookId = ComprobanteTimbrado.OperationBookId
                        operbal.Save(OperacionPago)
                        If Not ComprobanteTimbrado Is Nothing Then
                            RecepcionPagosBal.UpdatePagoGen(pagolist.Item(0).Id, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)
                        End If

                        ' Process 0 posts with GenerarPolizaPago, process 2 with
                        ' GenerarPolizaPago_DorlaTix, and process 1 posts nothing.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Parametro para truqui de papaya 
                            If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(xFEC1120010gsm.Pago)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1

                                Case 2
                                    If Not OmitirSplash Then SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_DorlaTix(xFEC1120010gsm.Pago)
                            End Select

                        End If

                        ' The policy folio is stored only when posting returned one, which never
                        ' happens under process 1.
                        If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then operbal.UpdateFolioPolizaCXC(OperacionPago)
                        Flag = True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using
        Catch ex As Exception
            If Not OmitirSplash AndAlso SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPagoGSM_copiaFrm: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Shows a status text on the optional bar item and calls Application.DoEvents so the caption
    ''' repaints while the caller keeps the UI thread busy; pending window messages, user input
    ''' included, are also processed during that call. Nothing happens when no bar item is set.
    ''' </summary>
    Public Sub SetProgramMessage(ByVal Message As String)
        'Si existe asignamos mensaje barstatic
        If Not ProgramMessageBarStaticItem Is Nothing Then
            ProgramMessageBarStaticItem.Caption = Message
            Application.DoEvents()
        End If
    End Sub



    ''' <summary>
    ''' Opens the account lookup attached to sender, built from the help definition
    ''' GetHelp_CuentaNivel8 returns for the account book and filtered to Categoriacuenta = 'B'. The
    ''' ledger connection string is fetched once into the global gSinfConnectionString and reused;
    ''' if it stays empty the method throws to its caller, since it has no handler.
    ''' </summary>
    Public Sub AyudaCuentasPago(ByVal sender As Object)
        If String.IsNullOrEmpty(gSinfConnectionString) Then
            gSinfConnectionString = GetSinfConnectionString()
        End If

        ' Both business objects below need the connection string, so the method stops here rather
        ' than querying with an empty one.
        If String.IsNullOrEmpty(gSinfConnectionString) Then Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxX.")

        Dim ayudaBL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP()
        ayudaBL.ConnectionString = gSinfConnectionString

        Dim catCtaContableBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
        catCtaContableBAL.ConnectionString = gSinfConnectionString

        Dim ayudaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = ayudaBL.GetHelp(catCtaContableBAL.GetHelp_CuentaNivel8(catCtaContableBAL.Book_Name))
        ' The final False argument and the filter are passed as is to the help runner, which shows
        ' the lookup for the control given as sender.
        Dim performHelp As New LORVAVEX.MINETRA.WinForms.eBook.CLS_PERFORMHELP(sender, ayudaInfo, False, "Categoriacuenta = 'B'")
        Call performHelp.PerformHelp()

    End Sub
    ''' <summary>
    ''' Uses the same help definition and filter as AyudaCuentasPago but returns the matching rows
    ''' as a DataTable instead of opening the lookup; the same empty-connection exception reaches
    ''' the caller.
    ''' </summary>
    Public Function GetCuentasBanco() As DataTable
        If String.IsNullOrEmpty(gSinfConnectionString) Then
            gSinfConnectionString = GetSinfConnectionString()
        End If

        If String.IsNullOrEmpty(gSinfConnectionString) Then Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxX.")

        Dim ayudaBL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP()
        ayudaBL.ConnectionString = gSinfConnectionString

        Dim catCtaContableBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
        catCtaContableBAL.ConnectionString = gSinfConnectionString

        Dim ayudaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = ayudaBL.GetHelp(catCtaContableBAL.GetHelp_CuentaNivel8(catCtaContableBAL.Book_Name))

        Return ayudaBL.GetHelpTable(ayudaInfo, "Categoriacuenta = 'B'")

    End Function
    ''' <summary>
    ''' Payment flow for invoices that carry tips. Besides the amounts of GenerarPago it tracks the
    ''' previous, paid and outstanding tip of each document. It stamps with the converter of the
    ''' configured version plus the receiver's addenda and stores the dialog's tip and grand totals
    ''' on the operation. The wait form is shown whatever OmitirSplash is.
    ''' </summary>
    Public Function GenerarPagoOASIS(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional ByVal OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Dim Flag As Boolean

        Try

            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            SetProgramMessage("Abriendo la edición del pago...")
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            ' xFEC1120110 is the tip-aware payment form, also used by GenerarPagoHotelGenerico and
            ' TimbrarPagoOASIS.
            Using xFEC1120110 As New xFEC1120110
                Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL

                Dim PropinaSum As Double = 0
                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If
                    Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado
                    Dim pago = 0.0
                    Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                    Dim clienteid As Integer = OperacionList.Item(0).IDCliente

                    xFEC1120110.Monedas = New CLS_CFDIMonedaBAL().GetMonedas
                    Dim clienteContable As New Client
                    Dim cuentacontable As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                    For Each row As CLS_OperacionInfo In OperacionList
                        'Buscando todos los documentos relacionados con el UUID
                        Dim Docto As New CLS_DoctoRelacionado
                        ' PropinaSum is declared outside the loop but reset for each invoice, so
                        ' one invoice's outstanding tip never carries into the next.
                        PropinaSum = 0
                        Dim parcialidades As Integer = 0
                        Dim CantidadDEpago As Double = 0
                        Dim cantidadDeppago As Double = 0
                        ' validacion records that earlier payment rows exist; together with a zero
                        ' outstanding tip it clears the tip fields below.
                        Dim validacion As Boolean = False
                        Dim bal As New CLS_ComprobanteBAL
                        'VALIDACIONES
                        If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        End If

                        If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                            Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                        End If

                        If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                        Dim DocumentosRelacionados As List(Of CLS_DoctoRelacionado) = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                        ' Any earlier payment row, cancelled or not, sets validacion.
                        If DocumentosRelacionados.Count > 0 Then
                            validacion = True
                            Dim numParcialidades As Integer = 0
                            For Each doc In DocumentosRelacionados
                                Dim Comp = RecepcionPagosBal.GetComplementoByNumDoc(doc.OperacionId)
                                If Not Comp Is Nothing Then

                                    If Comp.ComprobanteId > 0 AndAlso Comp.ComprobanteBookId > 0 Then
                                        If Not bal.GetComprobanteByBookIdNum_Doc(Comp.ComprobanteId, Comp.ComprobanteBookId).IsCancelled Then
                                            numParcialidades = numParcialidades + 1
                                        End If
                                    End If
                                End If
                            Next

                            ' Partiality is the number of live complements plus one. The balance,
                            ' the paid amount and the outstanding tip come from the last row
                            ' whatever its status.
                            parcialidades = numParcialidades + 1
                            CantidadDEpago = DocumentosRelacionados.Last().ImpSaldoInsoluto
                            cantidadDeppago = IIf(DocumentosRelacionados.Last().ImpPagado > DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpPagado)

                            'Llenando las propinas
                            PropinaSum = DocumentosRelacionados.Last().PropinaInsoluto
                            Dim PropinaPagado As Double = IIf(DocumentosRelacionados.Last().PropinaPagada > DocumentosRelacionados.Last().PropinaInsoluto, DocumentosRelacionados.Last().PropinaInsoluto, DocumentosRelacionados.Last().PropinaPagada)

                        End If

                        ' Client id 0 means lookup by RFC alone; otherwise the first invoice's
                        ' client id narrows it.
                        If clienteid = 0 Then
                            cuentacontable = clienteContable.GetClient(receptor)
                        Else
                            cuentacontable = clienteContable.GetClient(receptor, clienteid)
                        End If

                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.RegimenFiscalReceptor) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurado el régimen fiscal.", receptor))
                        End If

                        If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))

                        Dim polizabal As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_PolizaBAL(row.BookId)
                        polizabal.ConnectionString = gSinfConnectionString
                        ' The ledger balance replaces the earlier-payment balance, matched on
                        ' folio only; 0 falls back to the invoice total.
                        CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioNumber)) 'saldo real

                        pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                        If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"

                        Dim decimales As Integer = 2
                        decimales = xFEC1120110.Decimales(row.Moneda)
                        Docto.Id = 0
                        Docto.IdDocumento = row.UUID
                        Docto.Serie = row.FolioSerie
                        Docto.Folio = row.FolioNumber
                        Docto.MonedaDR = row.Moneda
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "1")
                        ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                        End If

                        Docto.TipoCambioFactura = row.Paridad
                        Docto.MetodoDePagoDR = row.MetodoPago
                        Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)
                        ' The previous tip is the last earlier row's outstanding tip, or, when
                        ' that is 0, ExtraNumerico1 plus Propina of the invoice; ExtraNumerico1
                        ' 100 and Propina 50 give 150.
                        Docto.PropinaAnt = IIf(PropinaSum = 0.0, Decimal.Add(row.ExtraNumerico1, row.Propina), PropinaSum)
                        Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)
                        If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then
                            ' Tip and balance share the same rate and rounding: a 150 tip on a USD
                            ' invoice at rate 20 gives 7.50, while MXN or a rate of 0 only rounds.
                            Docto.ImpSaldoAnt = Math.Round(Decimal.Divide(Convert.ToDecimal(Docto.ImpSaldoAnt), row.Paridad), decimales)
                            Docto.PropinaAnt = Math.Round(Decimal.Divide(Convert.ToDecimal(Docto.PropinaAnt), row.Paridad), decimales)
                        Else

                            Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                            Docto.PropinaAnt = Math.Round(Convert.ToDecimal(Docto.PropinaAnt), decimales)
                        End If
                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)
                        ' When earlier rows exist but no tip is outstanding, the tip fields are
                        ' cleared. PropinaPagada is taken from PropinaAnt before PropinaAnt is set
                        ' to '0', so under PUE it keeps the recomputed tip. Otherwise PUE pays the
                        ' whole tip and other methods pay '0', and the outstanding tip is previous
                        ' minus paid; a 150 tip under a non-PUE method gives paid 0 and
                        ' outstanding 150. GranTotal starts at '0' in both branches.
                        If PropinaSum = 0.0 And validacion = True Then
                            Docto.PropinaPagada = IIf(row.MetodoPago <> "PUE", "0", Docto.PropinaAnt)
                            Docto.PropinaInsoluto = "0"
                            Docto.GranTotal = "0"
                            Docto.PropinaAnt = "0"
                        Else
                            Docto.PropinaPagada = IIf(row.MetodoPago <> "PUE", "0", Docto.PropinaAnt)
                            Docto.PropinaInsoluto = Math.Round(Convert.ToDecimal(Docto.PropinaAnt) - Convert.ToDecimal(Docto.PropinaPagada), decimales)
                            Docto.GranTotal = "0"
                        End If

                        DoctoRelacionadoList.Add(Docto)
                    Next
                    xFEC1120110.OperacionListPropina = OperacionList 'ENVIO DE LA LISTA A LA FORMA 
                    xFEC1120110.SetDocuments(DoctoRelacionadoList)
                    xFEC1120110.Pago.Id = 0
                    xFEC1120110.Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                    xFEC1120110.Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                    xFEC1120110.Pago.MonedaP = OperacionList.Item(0).Moneda
                    ' CFDI 4.0 sends '1' for an MXN payment and 3.3 leaves it empty; other
                    ' currencies use the first invoice's rate.
                    If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        xFEC1120110.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "1", OperacionList.Item(0).Paridad)
                    ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        xFEC1120110.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                    End If

                    xFEC1120110.Pago.NumOperacion = ""
                    xFEC1120110.Pago.RfcEmisorCtaOrd = ""
                    xFEC1120110.Pago.CtaOrdenante = ""
                    xFEC1120110.Pago.RfcEmisorCtaBen = ""
                    xFEC1120110.Pago.TipoCadPago = ""
                    xFEC1120110.Pago.CertPago = ""
                    xFEC1120110.Pago.CadPago = ""
                    xFEC1120110.Pago.SelloPago = ""
                    xFEC1120110.Pago.RFC = receptor

                    'Se pone el nombre de la razon social
                    xFEC1120110.RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial

                    ' The account box starts with the configured default payment account.
                    xFEC1120110.CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    If xFEC1120110.ShowDialog() = DialogResult.OK Then
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        Dim pagolist As New List(Of CLS_Pago)
                        pagolist.Add(xFEC1120110.Pago)

                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        If String.IsNullOrEmpty(OperacionList.Item(0).ResidenciaFiscal) Then OperacionList.Item(0).ResidenciaFiscal = xFEC1120110.ResidenciaFiscalButtonEdit.EditValue
                        If String.IsNullOrEmpty(OperacionList.Item(0).NumRegIdTrib) Then OperacionList.Item(0).NumRegIdTrib = xFEC1120110.NumRegIdTextEdit.EditValue
                        ' Under CFDI 4.0 only, the first invoice's receiver name, postal code and
                        ' tax regime are replaced by the accounting client's, so the 3.3 path
                        ' keeps the invoice's own data.
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            OperacionList.Item(0).Receptor.RazonSocial = cuentacontable.RazonSocial
                            OperacionList.Item(0).Receptor.DomicilioFical.CodigoPostal = cuentacontable.CodigoPostal
                            OperacionList.Item(0).Receptor.RegimenFiscalReceptor = cuentacontable.RegimenFiscalReceptor
                        End If

                        ' This overload also receives the receiver's tax regime and postal code
                        ' explicitly; the other arguments are passed as empty strings or Nothing.
                        OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib, "", "", Nothing, "", OperacionList.Item(0).Receptor.RegimenFiscalReceptor, OperacionList.Item(0).Receptor.DomicilioFical.CodigoPostal)
                        If clienteid > 0 Then
                            OperacionPago.IDCliente = clienteid
                        End If
                        Dim SeriesBAL As New CLS_OperacionBAL
                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        ' The addenda is chosen by the new operation's receiver RFC, voucher type
                        ' id and order number and goes to the stamp in either version.
                        Dim addenda As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionPago.Receptor.Rfc, OperacionPago.TipoComprobante.Id, OperacionPago.NumeroOrden)
                        Dim ComprobanteTimbrado As CLS_ComprobanteInfo = Nothing
                        ' Only 3.3 and 4.0 stamp; with any other version ComprobanteTimbrado stays
                        ' Nothing.
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist), addenda)
                        End If

                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago40(pagolist), addenda)
                        End If


                        ' Tip and grand totals from the dialog are copied to the operation after
                        ' stamping, so they reach the saved operation record but not the stamp
                        ' call; empty values leave the operation's own.
                        If Not String.IsNullOrEmpty(pagolist.Item(0).TotalPropina) Then

                            OperacionPago.Propina = pagolist.Item(0).TotalPropina

                        End If

                        If Not String.IsNullOrEmpty(pagolist.Item(0).GranTotalPago) Then

                            OperacionPago.GranTotal = pagolist.Item(0).GranTotalPago

                        End If


                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        ' Here the payment is saved with the operation id assigned by stamping,
                        ' not the pre-stamp id used in GenerarPago.
                        xFEC1120110.Pago.OperacionId = ComprobanteTimbrado.OperationId

                        pagolist.Item(0).Id = RecepcionPagosBal.Save(pagolist)
                        OperacionPago.Id = ComprobanteTimbrado.OperationId
                        OperacionPago.BookId = ComprobanteTimbrado.OperationBookId
                        ' The operation is saved once, after taking the stamped voucher's id and
                        ' book.
                        SeriesBAL.Save(OperacionPago)

                        ' Links the saved payment to the stamped voucher and operation.
                        If Not ComprobanteTimbrado Is Nothing Then
                            RecepcionPagosBal.UpdatePagoGen(pagolist.Item(0).Id, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)
                        End If


                        ' Process 0 posts with no auxiliary table, process 2 posts through
                        ' DorlaTix, and process 1 posts nothing.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Parametro para truqui de papaya
                            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(xFEC1120110.Pago, False, clienteid, Nothing, ComprobanteTimbrado.FechaTimbrado)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1

                                Case 2
                                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_DorlaTix(xFEC1120110.Pago, False, clienteid)
                            End Select

                        End If

                        If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then SeriesBAL.UpdateFolioPolizaCXC(OperacionPago)

                        ' Flag is set only after linking, posting and storing the policy folio.
                        Flag = True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using


        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Flag
    End Function
    ''' <summary>
    ''' Funcion de pago generico para hoteles
    ''' </summary>
    ''' <param name="OperacionList"></param>
    ''' <param name="OperacionPago"></param>
    ''' <param name="OmitirSplash"></param>
    ''' <param name="IDP"></param>
    ''' <param name="SeEnviaAlGenerar"></param>
    ''' <returns></returns>
    Public Function GenerarPagoHotelGenerico(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional ByVal OmitirSplash As Boolean = False, Optional IDP As Integer = 0, Optional ByVal SeEnviaAlGenerar As Boolean = False) As Boolean
        Dim Flag As Boolean
        Try

            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            SetProgramMessage("Abriendo la edición del pago...")
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            ' Uses the tip-aware form xFEC1120110.
            Using xFEC112110 As New xFEC1120110
                Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL

                ' Holds the outstanding tip of the current invoice's last earlier row, reset for
                ' each invoice.
                Dim PropinaSum = 0.0
                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If
                    Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 

                    Dim pago = 0.0
                    Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                    Dim clienteid As Integer = OperacionList.Item(0).IDCliente

                    xFEC112110.Monedas = New CLS_CFDIMonedaBAL().GetMonedas
                    Dim CClientes As New List(Of String)
                    Dim cliente As New Client
                    Dim cuentacontable As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo

                    For Each row As CLS_OperacionInfo In OperacionList
                        'Buscando todos los documentos relacionados con el UUID
                        Dim Docto As New CLS_DoctoRelacionado
                        ' Resetting here keeps one invoice's tip from leaking into the next.
                        PropinaSum = 0
                        Dim parcialidades As Integer = 0
                        Dim CantidadDEpago As Double = 0
                        Dim cantidadDeppago As Double = 0
                        Dim validacion As Boolean = False
                        Dim bal As New CLS_ComprobanteBAL
                        'VALIDACIONES
                        If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        End If

                        If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                            Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                        End If

                        If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                        ' saldodefactura and parcialidadactual keep the values of the last live
                        ' earlier row, as in GenerarPago.
                        Dim DocumentosRelacionados As List(Of CLS_DoctoRelacionado) = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                        Dim saldodefactura As Double = 0.0
                        Dim parcialidadactual As Integer = 0
                        If DocumentosRelacionados.Count > 0 Then
                            validacion = True
                            Dim numParcialidades As Integer = 0
                            For Each doc In DocumentosRelacionados
                                Dim Comp = RecepcionPagosBal.GetComplementoByNumDoc(doc.OperacionId)
                                If Not Comp Is Nothing Then

                                    ' AndAlso stops before the voucher lookup when the complement
                                    ' has no stamped voucher, so only live, stamped payments
                                    ' count.
                                    If Comp.ComprobanteId > 0 AndAlso Comp.ComprobanteBookId > 0 AndAlso Not bal.GetComprobanteByBookIdNum_Doc(Comp.ComprobanteId, Comp.ComprobanteBookId).IsCancelled Then
                                        numParcialidades = numParcialidades + 1
                                        saldodefactura = doc.ImpSaldoInsoluto
                                        parcialidadactual = doc.NumParcialidad
                                    End If
                                End If
                            Next

                            ' The count-based value is a fallback for rows without a number.
                            parcialidades = numParcialidades + 1
                            ' Example: two live rows numbered 4 and 5 give partiality 6, not the
                            ' count-based 3; If is short-circuiting here, unlike IIf.
                            parcialidades = If(parcialidadactual > 0, parcialidadactual + 1, parcialidades)
                            CantidadDEpago = saldodefactura
                            cantidadDeppago = IIf(DocumentosRelacionados.Last().ImpPagado > DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpPagado)

                            'Llenando las propinas
                            PropinaSum = DocumentosRelacionados.Last().PropinaInsoluto
                            Dim propinapagadocantidad As Double = IIf(DocumentosRelacionados.Last().PropinaPagada > DocumentosRelacionados.Last().PropinaInsoluto, DocumentosRelacionados.Last().PropinaInsoluto, DocumentosRelacionados.Last().PropinaPagada)

                        End If
                        If clienteid = 0 Then
                            cuentacontable = cliente.GetClient(receptor)
                        Else
                            cuentacontable = cliente.GetClient(receptor, clienteid)
                        End If


                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.RegimenFiscalReceptor) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurado el régimen fiscal.", receptor))
                        End If

                        If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))

                        Dim polizabal As New CLS_PolizaBAL(row.BookId)
                        polizabal.ConnectionString = gSinfConnectionString
                        ' The ledger balance matched on series and folio replaces the last live
                        ' balance; 0 falls back to the invoice total.
                        CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioSerie, row.FolioNumber)) 'saldo real

                        pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                        If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"


                        Dim decimales As Integer = 2
                        decimales = xFEC112110.Decimales(row.Moneda)
                        Docto.Id = 0
                        Docto.IdDocumento = row.UUID
                        Docto.Serie = row.FolioSerie
                        Docto.Folio = row.FolioNumber
                        Docto.MonedaDR = row.Moneda
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "1")
                        ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                        End If

                        Docto.TipoCambioFactura = row.Paridad
                        Docto.MetodoDePagoDR = row.MetodoPago
                        Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)

                        Dim cantidadnoceptible As Double = 0.0
                        ' CuentasPropinas is split on commas without trimming, so each entry must
                        ' match a detail line's Identificacion exactly. Example: accounts 'A,B'
                        ' with detail lines A 30, C 20 and B 10 give 40 to add to the invoice tip.
                        Dim confretener As String() = gGeneralConfig.CuentasPropinas.Split(","c)
                        For Each det As CLS_OperacionDetalleInfo In row.Detalle
                            If confretener.Contains(det.Identificacion) Then
                                cantidadnoceptible += det.Importe
                            End If
                        Next

                        ' Unlike GenerarPagoOASIS, the starting tip is Propina plus these detail
                        ' amounts, without ExtraNumerico1; a non-zero outstanding tip from earlier
                        ' rows takes precedence.
                        Docto.PropinaAnt = IIf(PropinaSum = 0.0, row.Propina + cantidadnoceptible, PropinaSum)
                        Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)

                        If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then

                            Docto.ImpSaldoAnt = Math.Round(Decimal.Divide(Convert.ToDecimal(Docto.ImpSaldoAnt), row.Paridad), decimales)
                            Docto.PropinaAnt = Math.Round(Decimal.Divide(Convert.ToDecimal(Docto.PropinaAnt), row.Paridad), decimales)
                        Else

                            Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                            Docto.PropinaAnt = Math.Round(Convert.ToDecimal(Docto.PropinaAnt), decimales)

                        End If
                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)
                        ' Same clearing rule as GenerarPagoOASIS: earlier rows with no outstanding
                        ' tip reset the tip to '0', and PropinaPagada is taken before the reset.
                        If PropinaSum = 0.0 And validacion = True Then
                            Docto.PropinaPagada = IIf(row.MetodoPago <> "PUE", "0", Docto.PropinaAnt)
                            Docto.PropinaInsoluto = "0"
                            Docto.GranTotal = "0"
                            Docto.PropinaAnt = "0"
                        Else
                            Docto.PropinaPagada = IIf(row.MetodoPago <> "PUE", "0", Docto.PropinaAnt)
                            Docto.PropinaInsoluto = Math.Round(Convert.ToDecimal(Docto.PropinaAnt) - Convert.ToDecimal(Docto.PropinaPagada), decimales)
                            Docto.GranTotal = "0"
                        End If


                        DoctoRelacionadoList.Add(Docto)
                        ' Non-empty receiver e-mails are kept for the optional mailing at the end.
                        If Not String.IsNullOrEmpty(row.Receptor.Email) Then CClientes.Add(row.Receptor.Email)
                    Next
                    xFEC112110.OperacionListPropina = OperacionList 'ENVIO DE LA LISTA A LA FORMA 
                    xFEC112110.SetDocuments(DoctoRelacionadoList)
                    xFEC112110.Pago.Id = 0
                    xFEC112110.Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                    xFEC112110.Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                    xFEC112110.Pago.MonedaP = OperacionList.Item(0).Moneda
                    If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        xFEC112110.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "1", OperacionList.Item(0).Paridad)
                    ElseIf gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        xFEC112110.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                    End If

                    xFEC112110.Pago.NumOperacion = ""
                    xFEC112110.Pago.RfcEmisorCtaOrd = ""
                    xFEC112110.Pago.CtaOrdenante = ""
                    xFEC112110.Pago.RfcEmisorCtaBen = ""
                    xFEC112110.Pago.TipoCadPago = ""
                    xFEC112110.Pago.CertPago = ""
                    xFEC112110.Pago.CadPago = ""
                    xFEC112110.Pago.SelloPago = ""
                    xFEC112110.Pago.RFC = receptor

                    'Se pone el nombre de la razon social
                    xFEC112110.RazonSocialTextEdit.Text = cuentacontable.RazonSocial

                    ' The account box starts with the configured default payment account.
                    xFEC112110.CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    If xFEC112110.ShowDialog() = DialogResult.OK Then
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        Dim pagolist As New List(Of CLS_Pago)
                        pagolist.Add(xFEC112110.Pago)

                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        If String.IsNullOrEmpty(OperacionList.Item(0).ResidenciaFiscal) Then OperacionList.Item(0).ResidenciaFiscal = xFEC112110.ResidenciaFiscalButtonEdit.EditValue
                        If String.IsNullOrEmpty(OperacionList.Item(0).NumRegIdTrib) Then OperacionList.Item(0).NumRegIdTrib = xFEC112110.NumRegIdTextEdit.EditValue


                        ' Receiver data is replaced by the accounting client's for any CFDI
                        ' version, unlike GenerarPagoOASIS.
                        OperacionList(0).Receptor.RazonSocial = cuentacontable.RazonSocial
                        OperacionList(0).Receptor.DomicilioFical.CodigoPostal = cuentacontable.CodigoPostal
                        OperacionList(0).Receptor.RegimenFiscalReceptor = cuentacontable.RegimenFiscalReceptor

                        ' This overload builds the operation from the whole first invoice after
                        ' the overrides above.
                        OperacionPago = RecepcionPagosBal.CreateOperacionPago(OperacionList.Item(0))
                        If clienteid > 0 Then
                            OperacionPago.IDCliente = clienteid
                        End If

                        ' Tip and grand totals from the dialog are set before the first save, so
                        ' the pre-stamp operation record already carries them.
                        If Not String.IsNullOrEmpty(pagolist.Item(0).TotalPropina) Then

                            OperacionPago.Propina = pagolist.Item(0).TotalPropina

                        End If

                        If Not String.IsNullOrEmpty(pagolist.Item(0).GranTotalPago) Then

                            OperacionPago.GranTotal = pagolist.Item(0).GranTotalPago

                        End If

                        Dim Operabal As New CLS_OperacionBAL
                        ' The operation is saved before stamping and the returned id is stored, so
                        ' the stamp and the payment row refer to a stored operation; after
                        ' stamping, the id and book are replaced by the voucher's and the
                        ' operation is saved again.
                        Dim IdOperacion As Integer = Operabal.Save(OperacionPago)

                        OperacionPago.Id = IdOperacion
                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        Dim addenda As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionPago.Receptor.Rfc, OperacionPago.TipoComprobante.Id, OperacionPago.NumeroOrden)
                        Dim ComprobanteTimbrado As CLS_ComprobanteInfo = Nothing
                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                            ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago(pagolist), addenda)
                        End If

                        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                            ComprobanteTimbrado = RecepcionPagosBal.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBal.ConvertPagotoCFDPago40(pagolist), addenda)
                        End If

                        ' A version other than 3.3 or 4.0 leaves no voucher and stops here, after
                        ' the first operation save.
                        If ComprobanteTimbrado Is Nothing Then Throw New Exception("No se pudo timbrar el pago.")
                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        ' The payment is saved with the id from the first operation save, before
                        ' the operation takes the stamped voucher's id.
                        xFEC112110.Pago.OperacionId = OperacionPago.Id
                        pagolist.Item(0).Id = RecepcionPagosBal.Save(pagolist)
                        OperacionPago.Id = ComprobanteTimbrado.OperationId
                        OperacionPago.BookId = ComprobanteTimbrado.OperationBookId
                        Operabal.Save(OperacionPago)

                        RecepcionPagosBal.UpdatePagoGen(pagolist.Item(0).Id, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)
                        ' After linking, the operation is marked generated and only that status is
                        ' written.
                        OperacionPago.IsGenerated = True
                        Operabal.UpdateStatusGenerado(OperacionPago)
                        ' Posting follows the same process switch as GenerarPagoOASIS, with no
                        ' working-period check.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(xFEC112110.Pago, False, clienteid, Nothing, ComprobanteTimbrado.FechaTimbrado)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1

                                Case 2
                                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    OperacionPago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_DorlaTix(xFEC112110.Pago, False, clienteid)
                            End Select

                        End If

                        If Not String.IsNullOrEmpty(OperacionPago.cxcFolioPoliza) Then Operabal.UpdateFolioPolizaCXC(OperacionPago)
                        '///////////////////////////////Parte del correo///////////////////////
                        If SeEnviaAlGenerar Then
                            ' Same mailing as GenerarPago: trimmed, validated addresses joined
                            ' with ';', sent only when at least one is valid.
                            Dim emails As String = ""
                            For Each email As String In CClientes
                                If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(email.Trim()) Then
                                    emails += IIf(String.IsNullOrEmpty(emails), email.Trim(), String.Format(";{0}", email.Trim()))
                                End If
                            Next
                            If Not String.IsNullOrEmpty(emails) Then
                                RecepcionPagosBal.EnvioCorreoPago(pagolist.Item(0).Id, emails)
                            End If
                        End If
                        Flag = True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using


        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Re-stamps payment IDP for tipped invoices in the same way as TimbrarPago, with the tip form
    ''' xFEC1120110. Partiality is always '1', and no earlier payment rows are read. When
    ''' gGeneralConfig.TipoPagoClientes is not 0, each invoice's ExtraNumerico1 is proposed as a
    ''' fully paid tip and the tip column is locked. After relinking, ActualizarPagos also receives
    ''' IDP and the edited payment list.
    ''' </summary>
    Public Function TimbrarPagoOASIS(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, IDP As Integer) As Boolean
        Dim Flag As Boolean
        Try

            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            Using xFEC120010 As New xFEC1120110
                ' This local RecepcionPagoBAL hides the class field of the same name, so the field
                ' is not touched here.
                Dim RecepcionPagoBAL As New CLS_RecepcionPagosBAL


                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
                    Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                    Dim clienteid As Integer = OperacionList.Item(0).IDCliente

                    xFEC120010.Monedas = New CLS_CFDIMonedaBAL().GetMonedas

                    For Each row As CLS_OperacionInfo In OperacionList
                        'Buscando todos los documentos relacionados con el UUID
                        Dim Docto As New CLS_DoctoRelacionado
                        ' The only balance source in this method is the ledger; no earlier payment
                        ' rows are read.
                        Dim CantidadDEpago As Double = 0

                        'VALIDACIONES
                        If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        End If

                        If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                            Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                        End If

                        If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                        Dim clientecontable As New Client
                        Dim cuentaclientecont As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        If clienteid = 0 Then
                            cuentaclientecont = clientecontable.GetClient(receptor)
                        Else
                            cuentaclientecont = clientecontable.GetClient(receptor, clienteid)
                        End If

                        If cuentaclientecont Is Nothing OrElse String.IsNullOrEmpty(cuentaclientecont.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))
                        End If

                        Dim polizabal As New CLS_PolizaBAL(row.BookId)
                        polizabal.ConnectionString = gSinfConnectionString
                        ' The ledger balance by account and folio becomes the previous balance; 0
                        ' falls back to the invoice total.
                        CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentaclientecont.CveCtaContable, row.FolioNumber)) 'saldo real

                        ' Only 'PESOS' is normalized here; an empty currency stays empty.
                        If String.Compare(row.Moneda, "PESOS", True) = 0 Then
                            row.Moneda = "MXN"
                        End If
                        Dim decimales As Integer = 2
                        decimales = xFEC120010.Decimales(row.Moneda)
                        Docto.Id = 0
                        Docto.IdDocumento = row.UUID
                        Docto.Serie = row.FolioSerie
                        Docto.Folio = row.FolioNumber
                        Docto.MonedaDR = row.Moneda
                        Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                        Docto.MetodoDePagoDR = row.MetodoPago
                        ' Every document is sent as the first partiality, whatever was paid
                        ' before.
                        Docto.NumParcialidad = "1"
                        Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)
                        Docto.ImpSaldoAnt = Math.Round(IIf(String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0, Convert.ToDecimal(Docto.ImpSaldoAnt) / row.Paridad, Convert.ToDecimal(Docto.ImpSaldoAnt)), decimales)
                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)
                        'nuevos campos cuando la propinas en el pago se toman en cuenta

                        If Not MOD_General.gGeneralConfig.TipoPagoClientes = 0 Then
                            ' ExtraNumerico1 fills both the previous and the paid tip, so the tip
                            ' is settled in this payment. Example: 50 on a PUE invoice with
                            ' previous balance 1000 gives outstanding tip 0 and GranTotal 1050; on
                            ' a non-PUE invoice ImpPagado is '0', so GranTotal is 50.
                            Docto.PropinaAnt = row.ExtraNumerico1
                            Docto.PropinaPagada = row.ExtraNumerico1
                            Docto.PropinaInsoluto = 0
                            Docto.GranTotal = CDbl(row.ExtraNumerico1) + CDbl(Docto.ImpPagado)

                        End If
                        DoctoRelacionadoList.Add(Docto)
                    Next
                    xFEC120010.SetDocuments(DoctoRelacionadoList)
                    xFEC120010.Pago.Id = 0
                    xFEC120010.Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")
                    xFEC120010.Pago.FormaDePagoP = OperacionList.Item(0).FormaPago
                    xFEC120010.Pago.MonedaP = OperacionList.Item(0).Moneda
                    xFEC120010.Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "", OperacionList.Item(0).Paridad)
                    xFEC120010.Pago.NumOperacion = ""
                    xFEC120010.Pago.RfcEmisorCtaOrd = ""
                    xFEC120010.Pago.CtaOrdenante = ""
                    xFEC120010.Pago.RfcEmisorCtaBen = ""
                    xFEC120010.Pago.TipoCadPago = ""
                    xFEC120010.Pago.CertPago = ""
                    xFEC120010.Pago.CadPago = ""
                    xFEC120010.Pago.SelloPago = ""
                    xFEC120010.Pago.RFC = receptor
                    ' The payment account stored for IDP is shown and locked, together with the
                    ' paid-amount column.
                    Dim cuentaPago As String = RecepcionPagoBAL.CuentaPago(IDP)
                    xFEC120010.CuentaPagoButtonEdit.Text = cuentaPago.ToString
                    xFEC120010.CuentaPagoButtonEdit.Enabled = False
                    xFEC120010.DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False
                    'Se pone el nombre de la razon social
                    xFEC120010.RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial
                    ' The tip column is locked only in the mode that filled the tip fields, so the
                    ' proposed tips cannot be edited in the grid.
                    If Not MOD_General.gGeneralConfig.TipoPagoClientes = 0 Then
                        xFEC120010.DocumentosGridView.Columns("PropinaPagada").OptionsColumn.AllowEdit = False
                    End If
                    'Se abre el formulario de pagos para poder editar la información.
                    If xFEC120010.ShowDialog() = DialogResult.OK Then

                        ' The accepted header is wrapped in a one-item list for the converter, the
                        ' relink and ActualizarPagos.
                        Dim pagolist As New List(Of CLS_Pago)
                        pagolist.Add(xFEC120010.Pago)

                        ' Residence data is taken from the first invoice as stored; the dialog's
                        ' values are not copied back in this method.
                        OperacionPago = RecepcionPagoBAL.CreateOperacionPago(OperacionList.Item(0).ExpedidoEn.CodigoPostal, OperacionList.Item(0).Receptor.Rfc, OperacionList.Item(0).Receptor.RazonSocial, OperacionList.Item(0).ResidenciaFiscal, OperacionList.Item(0).NumRegIdTrib)

                        If clienteid > 0 Then
                            OperacionPago.IDCliente = clienteid
                        End If

                        ' As in TimbrarPago, the complement under IDP leads to the original
                        ' voucher, whose folio and series locate the existing operation to reuse.
                        Dim ComplementoPago = New CLS_RecepcionPagosBAL().GetComplementoByNumDoc(IDP)
                        'Buscando el Folio del comprobante
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL
                        Dim Comprobante As New CLS_ComprobanteInfo
                        Comprobante.Id = ComplementoPago.ComprobanteId
                        Comprobante.ComprobanteBookId = ComplementoPago.ComprobanteBookId
                        Comprobante = ComprobanteBAL.GetComprobante(Comprobante)
                        OperacionPago.FolioNumber = Comprobante.FolioNumber

                        Dim OperacionDAO As New CLS_OperacionDAO
                        Dim SerieB As New CLS_SerieBAL
                        Dim Serie As CLS_SerieInfo = SerieB.GetSeriesBySerie(Comprobante.FolioSeries)

                        Dim OperaCreada As CLS_OperacionInfo = OperacionDAO.GetOperacionBySerieFolioOper(Serie, OperacionPago)
                        OperacionPago.Id = OperaCreada.Id
                        ' Stamping always uses ConvertPagotoCFDPago; the voucher then takes its
                        ' OperationType from the series before it is saved.
                        Dim ComprobanteTimbrado As CLS_ComprobanteInfo = RecepcionPagoBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagoBAL.ConvertPagotoCFDPago(pagolist))
                        ComprobanteTimbrado.OperationType = Serie.OperationType


                        ComprobanteBAL.Save(ComprobanteTimbrado)

                        If Not ComprobanteTimbrado Is Nothing Then
                            RecepcionPagoBAL.UpdatePagoGen(IDP, ComprobanteTimbrado.Id, ComprobanteTimbrado.ComprobanteBookId, OperacionPago.Id)

                            ' Runs only when stamping returned a voucher, right after the voucher
                            ' link is updated.
                            RecepcionPagoBAL.ActualizarPagos(IDP, pagolist)
                        End If

                        Flag = True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If

            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message))
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Prepares one payment without stamping. It builds the related documents from the invoices,
    ''' merges or adjusts them against PagoSeleccionado or the pending PagosList, and shows
    ''' xFEC1120010. It returns the edited CLS_Pago, or Nothing on cancel, empty input or error.
    ''' Through ByRef it also sets Extras to the dialog's residence and tax-id text and
    ''' PM_SucursalInfo to the branch chosen in the dialog.
    ''' </summary>
    Public Function GenerarPagoMulti(OperacionList As List(Of CLS_OperacionInfo), PagoSeleccionado As CLS_Pago, PagosList As List(Of CLS_Pago), ByRef Extras As String, Optional Compensacion As String = "", Optional ExpedPorSucursal As Boolean = False, Optional ByRef PM_SucursalInfo As CLS_SurcursalInfo = Nothing) As CLS_Pago
        Try
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            End If

            Dim DoctoRelacionadoList As New List(Of CLS_DoctoRelacionado) 'Inicializando docto relacionado 
            Dim CantidadesList As New List(Of String)

            SetProgramMessage("Abriendo la edición del pago...")
            ' The wait form is shown here and not closed before the dialog by this method; the
            ' dialog receives the same manager below.
            If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            Using xFec As New xFEC1120010
                With xFec
                    .LayoutControlItemrelacionado.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    .LayoutControlItemUUIDRel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL
                    Dim SucursalBAL As New CLS_SucursalBAL
                    Dim SurListaSucursal As New List(Of CLS_SurcursalInfo)
                    ' A Nothing or empty list skips the dialog and ends with Nothing.
                    If Not OperacionList Is Nothing AndAlso OperacionList.Count > 0 Then
                        If OperacionList.Count > 0 Then
                            Dim decimales As Integer = 2

                            If OperacionList.Contains(Nothing) Then
                                Throw New Exception("Se selecciono al menos un Pago.")
                            End If
                            Dim pago = 0.0
                            Dim receptor As String = OperacionList.Item(0).Receptor.Rfc
                            Dim clienteid As Integer = OperacionList.Item(0).IDCliente

                            ' The currency catalog is put on the form before Decimales is asked
                            ' for each row.
                            .Monedas = New CLS_CFDIMonedaBAL().GetMonedas
                            For Each row As CLS_OperacionInfo In OperacionList
                                'Buscando todos los documentos relacionados con el UUID
                                Dim Docto As New CLS_DoctoRelacionado

                                Dim parcialidades As Integer = 0
                                Dim CantidadDEpago As Double = 0
                                Dim cantidadDeppago As Double = 0
                                'VALIDACIONES
                                Dim bal As New CLS_ComprobanteBAL
                                If row.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                                    Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                                End If

                                If row.Receptor Is Nothing OrElse row.Receptor.Rfc = "" OrElse row.Receptor.Rfc <> receptor Then
                                    Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                                End If

                                If String.IsNullOrEmpty(row.cxcFolioPoliza) Then Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", row.Id))

                                ' Earlier payment rows are counted only when their voucher is
                                ' stamped and not cancelled.
                                Dim DocumentosRelacionados As List(Of CLS_DoctoRelacionado) = RecepcionPagosBal.GetDocumentsByUUID(row.UUID)
                                If DocumentosRelacionados.Count > 0 Then
                                    Dim numParcialidades As Integer = 0
                                    For Each doc In DocumentosRelacionados
                                        Dim Comp = RecepcionPagosBal.GetComplementoByNumDoc(doc.OperacionId)
                                        If Not Comp Is Nothing Then

                                            If Comp.ComprobanteId > 0 AndAlso Comp.ComprobanteBookId > 0 Then
                                                If Not bal.GetComprobanteByBookIdNum_Doc(Comp.ComprobanteId, Comp.ComprobanteBookId).IsCancelled Then
                                                    numParcialidades = numParcialidades + 1
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' The balance and capped paid amount come from the last
                                    ' earlier row whatever its status.
                                    parcialidades = numParcialidades + 1
                                    CantidadDEpago = DocumentosRelacionados.Last().ImpSaldoInsoluto
                                    cantidadDeppago = IIf(DocumentosRelacionados.Last().ImpPagado > DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpSaldoInsoluto, DocumentosRelacionados.Last().ImpPagado)
                                End If

                                'Buscando al cliente
                                Dim cliente As New Client
                                Dim cuentacontable As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                                If clienteid = 0 Then
                                    cuentacontable = cliente.GetClient(receptor)
                                Else
                                    cuentacontable = cliente.GetClient(receptor, clienteid)
                                End If

                                If cuentacontable Is Nothing OrElse String.IsNullOrEmpty(cuentacontable.CveCtaContable) Then Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", receptor))

                                Dim polizabal As New CLS_PolizaBAL(row.BookId)
                                polizabal.ConnectionString = gSinfConnectionString
                                ' The ledger balance on account and folio replaces the
                                ' earlier-payment balance; 0 falls back to the invoice total.
                                CantidadDEpago = Convert.ToDouble(polizabal.GetSaldoFactura(cuentacontable.CveCtaContable, row.FolioNumber)) 'saldo real


                                pago = pago + IIf(cantidadDeppago > 0, cantidadDeppago, row.TotalImporte)

                                If String.Compare(row.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(row.Moneda) Then row.Moneda = "MXN"

                                ' Each row overwrites decimales, so later steps that read it
                                ' without resetting use the last row's currency.
                                decimales = xFec.Decimales(row.Moneda)

                                ' A row is added only when none of PagoSeleccionado's
                                ' documents has this row's UUID. For example, with documents
                                ' A and B in the selected payment, row A is skipped and row C
                                ' is added. If the selected payment has no documents, every
                                ' row is added here.
                                If Not PagoSeleccionado Is Nothing Then
                                    Dim exist As Boolean = True
                                    For Each d As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                        If d.IdDocumento <> row.UUID Then
                                            exist = True
                                        Else
                                            exist = False
                                            Exit For
                                        End If
                                    Next
                                    If exist Then
                                        Docto.Id = row.Id
                                        Docto.IdDocumento = row.UUID
                                        Docto.Serie = row.FolioSerie
                                        Docto.Folio = row.FolioNumber
                                        Docto.MonedaDR = row.Moneda
                                        ' With a selected payment, same-currency documents get an
                                        ' empty exchange rate.
                                        Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "")
                                        Docto.TipoCambioFactura = row.Paridad
                                        Docto.MetodoDePagoDR = row.MetodoPago
                                        Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)
                                        Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)
                                        If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then
                                            Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) / row.Paridad, decimales)
                                        Else

                                            Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                                        End If
                                        Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                                        Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)

                                        ' Previous balances are collected in parallel with the
                                        ' documents for ImpSaldoAntList.
                                        DoctoRelacionadoList.Add(Docto)
                                        If Not String.IsNullOrEmpty(Docto.ImpSaldoAnt) Then
                                            CantidadesList.Add(Docto.ImpSaldoAnt)
                                        End If
                                    End If
                                Else
                                    Docto.Id = row.Id
                                    Docto.IdDocumento = row.UUID
                                    Docto.Serie = row.FolioSerie
                                    Docto.Folio = row.FolioNumber
                                    Docto.MonedaDR = row.Moneda

                                    ' Without a selected payment, same-currency documents get a
                                    ' rate of '1', and the invoice's operation id is kept as Id.
                                    Docto.TipoCambioDR = IIf(OperacionList.Item(0).Moneda <> row.Moneda, row.Paridad, "1")
                                    Docto.TipoCambioFactura = row.Paridad
                                    Docto.MetodoDePagoDR = row.MetodoPago
                                    Docto.NumParcialidad = IIf(parcialidades = 0, IIf(row.MetodoPago <> "PUE", "1", ""), parcialidades.ToString)
                                    Docto.ImpSaldoAnt = IIf(CantidadDEpago = 0, row.TotalImporte, CantidadDEpago)
                                    If String.Compare(row.Moneda, "MXN", True) <> 0 AndAlso row.Paridad > 0 Then
                                        Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) / row.Paridad, decimales)
                                    Else

                                        Docto.ImpSaldoAnt = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt), decimales)
                                    End If
                                    Docto.ImpPagado = IIf(row.MetodoPago <> "PUE", "0", Docto.ImpSaldoAnt)
                                    Docto.ImpSaldoInsoluto = Math.Round(Convert.ToDecimal(Docto.ImpSaldoAnt) - Convert.ToDecimal(Docto.ImpPagado), decimales)

                                    DoctoRelacionadoList.Add(Docto)
                                    If Not String.IsNullOrEmpty(Docto.ImpSaldoAnt) Then
                                        CantidadesList.Add(Docto.ImpSaldoAnt)
                                    End If
                                End If
                            Next
                            ' The selected payment's documents are appended after the new ones,
                            ' copied field by field with their stored Id, so the dialog shows the
                            ' whole payment being edited.
                            If Not PagoSeleccionado Is Nothing Then
                                If PagoSeleccionado.Documentos.Count > 0 Then
                                    'Antes de llamar al Form , debemos recuperar cada uno de los documentos y pagos de ese complemento
                                    For Each Doclist As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                        Dim DocAUtilizar As New CLS_DoctoRelacionado
                                        ' Decimal places follow each stored document's own
                                        ' currency.
                                        decimales = .Decimales(Doclist.MonedaDR)
                                        DocAUtilizar.Id = Doclist.Id

                                        DocAUtilizar.IdDocumento = Doclist.IdDocumento
                                        DocAUtilizar.Serie = Doclist.Serie
                                        DocAUtilizar.Folio = Doclist.Folio
                                        DocAUtilizar.MonedaDR = Doclist.MonedaDR
                                        DocAUtilizar.TipoCambioDR = Doclist.TipoCambioDR
                                        DocAUtilizar.TipoCambioFactura = Doclist.TipoCambioFactura
                                        DocAUtilizar.MetodoDePagoDR = Doclist.MetodoDePagoDR
                                        DocAUtilizar.NumParcialidad = Doclist.NumParcialidad
                                        DocAUtilizar.ImpSaldoAnt = Doclist.ImpSaldoAnt
                                        DocAUtilizar.ImpPagado = Doclist.ImpPagado
                                        DocAUtilizar.ImpSaldoInsoluto = Doclist.ImpSaldoInsoluto

                                        DoctoRelacionadoList.Add(DocAUtilizar)
                                        If Not String.IsNullOrEmpty(DocAUtilizar.ImpSaldoAnt) Then
                                            CantidadesList.Add(DocAUtilizar.ImpSaldoAnt)
                                        End If
                                    Next
                                End If
                            Else
                                ' Without a selected payment, a new document that also appears in
                                ' a pending payment of PagosList continues from it: partiality
                                ' becomes that number plus one, previous and outstanding balance
                                ' take its outstanding balance, and nothing is paid yet. Example:
                                ' a pending payment left document X at partiality 2 with 300
                                ' outstanding, so X becomes partiality 3, previous 300, paid 0,
                                ' outstanding 300. If several pending payments hold X, the last
                                ' one scanned wins.
                                If Not PagosList Is Nothing AndAlso PagosList.Count > 0 Then
                                    For Each dl As CLS_DoctoRelacionado In DoctoRelacionadoList
                                        For Each p As CLS_Pago In PagosList
                                            For Each d As CLS_DoctoRelacionado In p.Documentos
                                                If dl.IdDocumento = d.IdDocumento Then
                                                    dl.NumParcialidad = d.NumParcialidad + 1
                                                    dl.ImpSaldoAnt = d.ImpSaldoInsoluto
                                                    dl.ImpPagado = 0
                                                    dl.ImpSaldoInsoluto = d.ImpSaldoInsoluto


                                                End If
                                            Next
                                        Next
                                    Next
                                End If

                            End If


                            ' The form receives the invoice list and the assembled documents
                            ' before the header is filled.
                            .OperacionListPropina = OperacionList
                            .SetDocuments(DoctoRelacionadoList)
                            .Pago.Id = 0
                            .Pago.FechaPago = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")

                            ' The form of payment is the selected payment's, else Compensacion
                            ' when it is not empty, else the first invoice's.
                            .Pago.FormaDePagoP = If(PagoSeleccionado Is Nothing, If(String.IsNullOrEmpty(Compensacion), OperacionList.Item(0).FormaPago, Compensacion), PagoSeleccionado.FormaDePagoP)

                            .Pago.MonedaP = OperacionList.Item(0).Moneda

                            ' The rate is '1' for MXN and the first invoice's rate otherwise, with
                            ' no version check.
                            .Pago.TipoCambioP = IIf(OperacionList.Item(0).Moneda = "MXN", "1", OperacionList.Item(0).Paridad)
                            .Pago.NumOperacion = ""
                            .Pago.RfcEmisorCtaOrd = ""
                            .Pago.CtaOrdenante = ""
                            .Pago.RfcEmisorCtaBen = ""
                            .Pago.TipoCadPago = ""
                            .Pago.CertPago = ""
                            .Pago.CadPago = ""
                            .Pago.SelloPago = ""
                            .Pago.RFC = receptor
                            .RazonSocialTextEdit.Text = OperacionList.Item(0).Receptor.RazonSocial
                            'Se agregan los datos de la sucursal que se requieren
                            If ExpedPorSucursal Then
                                ' With ExpedPorSucursal, the dialog is preset with PM_SucursalInfo
                                ' when it is given, else with the first invoice's issue branch;
                                ' without the flag no branch is preset.
                                If Not PM_SucursalInfo Is Nothing Then
                                    .CodigoPostalSucursal = PM_SucursalInfo.CodigoPostal
                                    .NombreSucursal = PM_SucursalInfo.Nombre
                                    .SucursalIDAux = PM_SucursalInfo.Id
                                Else
                                    .CodigoPostalSucursal = OperacionList.Item(0).ExpedidoEn.CodigoPostal
                                    .NombreSucursal = OperacionList.Item(0).ExpedidoEn.Nombre
                                    ' The branch id is sent as trimmed text only when it is
                                    ' positive, otherwise as an empty string.
                                    .SucursalIDAux = IIf(OperacionList.Item(0).ExpedidoEn.Id > 0, OperacionList.Item(0).ExpedidoEn.Id.ToString.Trim, "")
                                End If
                            End If

                            ' The account box starts with the configured default payment account.
                            .CuentaPagoButtonEdit.Text = If(IsDBNull(gGeneralConfig), String.Empty, gGeneralConfig.CuentaPagoDefault)
                            ' The previous balances are passed in the same order as the documents.
                            .ImpSaldoAntList = CantidadesList

                            ' The form gets the same wait-form manager. On OK the wait form is
                            ' shown again if hidden and left open on return.
                            .SplashScreenManager3 = SplashScreenManager1

                            If .ShowDialog = DialogResult.OK Then
                                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                                'Para obtener la info de sucursal
                                Dim ComplementoSucursal As New CLS_SurcursalInfo
                                'Se pasa el valor de la sucursal info al codigo postal 
                                ComplementoSucursal = .S_SucursalInfo

                                ' Extras joins the dialog's residence and tax-id texts with a
                                ' comma, for example 'USA,123456'; PM_SucursalInfo receives the
                                ' dialog's branch.
                                Extras = .ResidenciaFiscalButtonEdit.Text & "," & .NumRegIdTextEdit.Text
                                PM_SucursalInfo = ComplementoSucursal
                                SetProgramMessage("")
                                ' The edited header is returned without stamping or saving; the
                                ' caller does both.
                                Return .Pago
                            End If

                            SetProgramMessage("")
                            ' Cancelling returns Nothing after clearing the status text.
                            Return Nothing
                        Else
                            Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                        End If
                    Else

                        If Not PagoSeleccionado Is Nothing Then
                            If PagoSeleccionado.Documentos.Count > 0 Then
                                'Antes de llamar al Form , debemos recuperar cada uno de los documentos y pagos de ese complemento
                                For Each Doclist As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                    Dim DocAUtilizar As New CLS_DoctoRelacionado
                                    ' Here the copies start with Id 0, unlike the copies in the
                                    ' branch with invoices, which keep the stored Id.
                                    DocAUtilizar.Id = 0
                                    DocAUtilizar.IdDocumento = Doclist.IdDocumento
                                    DocAUtilizar.Serie = Doclist.Serie
                                    DocAUtilizar.Folio = Doclist.Folio
                                    DocAUtilizar.MonedaDR = Doclist.MonedaDR
                                    DocAUtilizar.TipoCambioDR = Doclist.TipoCambioDR
                                    DocAUtilizar.TipoCambioFactura = Doclist.TipoCambioFactura
                                    DocAUtilizar.MetodoDePagoDR = Doclist.MetodoDePagoDR
                                    DocAUtilizar.NumParcialidad = Doclist.NumParcialidad
                                    DocAUtilizar.ImpSaldoAnt = Doclist.ImpSaldoAnt
                                    DocAUtilizar.ImpPagado = Doclist.ImpPagado
                                    DocAUtilizar.ImpSaldoInsoluto = Doclist.ImpSaldoInsoluto

                                    DoctoRelacionadoList.Add(DocAUtilizar)
                                    If Not String.IsNullOrEmpty(DocAUtilizar.ImpSaldoAnt) Then
                                        CantidadesList.Add(DocAUtilizar.ImpSaldoAnt)
                                    End If
                                Next
                            End If
                        Else
                            ' The same pending-payment adjustment as above applies, with
                            ' partiality and balances taken from the last matching pending
                            ' document.
                            If Not PagosList Is Nothing AndAlso PagosList.Count > 0 Then
                                For Each dl As CLS_DoctoRelacionado In DoctoRelacionadoList
                                    For Each p As CLS_Pago In PagosList
                                        For Each d As CLS_DoctoRelacionado In p.Documentos
                                            If dl.IdDocumento = d.IdDocumento Then
                                                dl.NumParcialidad = d.NumParcialidad + 1
                                                dl.ImpSaldoAnt = d.ImpSaldoInsoluto
                                                dl.ImpPagado = 0
                                                dl.ImpSaldoInsoluto = d.ImpSaldoInsoluto

                                            End If
                                        Next
                                    Next
                                Next
                            End If

                        End If

                    End If
                End With
            End Using
        Catch ex As Exception
            ' On error the wait form is closed and Nothing is returned, the same result as a
            ' cancel.
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            MessageBox.Show(String.Format("GenerarPago: {0}", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Replaces TableAux with an empty table whose four string columns are, in order, Folio, Serie,
    ''' OperBookId and OperId, the order AddFactAux fills; errors are swallowed.
    ''' </summary>
    Public Sub createTableAuxPago()
        Try
            TableAux = New DataTable("TableAux")

            TableAux.Columns.Add("Folio", GetType(String))
            TableAux.Columns.Add("Serie", GetType(String))
            TableAux.Columns.Add("OperBookId", GetType(String))
            TableAux.Columns.Add("OperId", GetType(String))


        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends one invoice row in column order, with the book id and operation id stored as text in
    ''' the string columns. If TableAux was not created first, the error is swallowed and the row is
    ''' not added.
    ''' </summary>
    Public Sub AddFactAux(ByVal Oper As CLS_OperacionInfo)
        Try


            TableAux.Rows.Add(Oper.FolioNumber, Oper.FolioSerie, Oper.BookId, Oper.Id)

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Returns True when the installation's license serial equals one fixed serial or its project
    ''' code equals one fixed number. Or evaluates both comparisons. If reading the configuration
    ''' throws, the message is shown and the function ends with its default False.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim CodigoLicencia = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "COPA-RMEX-0000-0001" Or LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode = 94646 Then
                Return True
            Else

                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Concat("ProcesoPagosAldevia: ", ex.Message))
        End Try

    End Function


End Class
