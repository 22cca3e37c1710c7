' Builds CFDI payment receipts for income invoices that all belong to one receiver. Each variant
' checks the selected invoices and turns each into a related-document row: installment number,
' previous balance, and paid and remaining amounts, taken from earlier payment records and the
' ledger balance. It then fills a payment editor and shows it modally. On OK, most variants create
' the payment operation, stamp it with CreateCfdWithLorvavexLibrary2, may post an accounting
' entry, save the payment and link it with UpdatePagoGen. The Timbrar variants instead reuse the
' folio and operation of the payment given by IDP, and GenerarPagoMulti only returns the edited
' payment. gGeneralConfig is loaded lazily into shared state, and errors end in a message box
' instead of propagating.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports DevExpress.XtraLayout.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports DevExpress.XtraEditors


''' <summary>
''' Each payment method opens its own editor inside a Using block, so the form is disposed whether
''' the method returns, is cancelled or throws. Only the wait-form manager, the status-bar item,
''' RecepcionPagoBAL and TableAux live on between calls.
''' </summary>
Public Class CLS_RecepcionPagos


#Region "VARIABLES"
    ''' <summary>
    ''' Created once by the constructor. TimbrarPago reads earlier records through
    ''' Me.RecepcionPagoBAL, because inside that method a local of the same name hides this field
    ''' wherever Me is not written. The other payment methods build their own DocumentBAL instead of
    ''' using it.
    ''' </summary>
    Dim RecepcionPagoBAL As BusinessLayer.Complementos.CLS_RecepcionPagosBAL
    ''' <summary>
    ''' Holds the invoice keys (folio, series, book id, operation id) for the accounting entry.
    ''' createTableAuxPago replaces it with an empty four-column table and AddFactAux appends one
    ''' row per invoice, so the table must be created first. GenerarPago does both at the start of
    ''' every run, so rows from an earlier call never reach a later entry. Only GenerarPago hands it
    ''' to GenerarPolizaPago; the other variants pass Nothing in that position.
    ''' </summary>
    Dim TableAux As DataTable
#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Optional status-bar label. SetProgramMessage writes to it only when it is assigned, so
    ''' leaving it Nothing just suppresses the progress text without any error.
    ''' </summary>
    Public Property ProgramMessageBarStaticItem() As DevExpress.XtraBars.BarStaticItem
    ''' <summary>
    ''' Must be assigned before calling any variant that shows the wait form.
    ''' GenerarPago_Aldevia, GenerarPagoOASIS, GenerarPagoHotelGenerico and GenerarPagoMulti
    ''' use it whenever they run; GenerarPago and GenerarPagoGSM_copiaFrm use it only when
    ''' OmitirSplash is False. An unassigned manager ends in the method's error message box.
    ''' </summary>
    Public Property SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#End Region

    ''' <summary>
    ''' The business-layer field is the only state prepared here; TableAux stays Nothing until
    ''' createTableAuxPago runs.
    ''' </summary>
    Public Sub New()
        RecepcionPagoBAL = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
    End Sub
    ''' <summary>
    ''' Re-stamps the payment whose record id is IDP for the given invoices. Rows keep the
    ''' installment number and paid amount already stored for each UUID, and the account comes from
    ''' that payment and is locked. After OK, the new comprobante reuses the old folio number and
    ''' the operation found by series and folio, is saved, and is linked back to IDP. Returns True
    ''' once that path completes; cancel or any error gives False.
    ''' </summary>
    Public Function TimbrarPago(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, IDP As Integer) As Boolean
        Try

            ' Configuration is loaded on first use and kept in the shared global, so later calls
            ' of any variant skip the load.
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            Dim lExtras As String = String.Empty
            Using FrmCFDIPagos As New xFEC1120010


                ' Shows the tools group and the related-UUID fields. Whatever the user types there
                ' comes back as UUIDRelacionado and is passed to CreateOperacionPago as its extras
                ' argument.
                FrmCFDIPagos.RibbonPageGroupHerramientas.Visible = True
                FrmCFDIPagos.LayoutControlItemrelacionado.Visibility = LayoutVisibility.Always
                FrmCFDIPagos.LayoutControlItemUUIDRel.Visibility = LayoutVisibility.Always
                Dim contparcialidades As Integer = 0
                Dim imppagado As Double = 0
                ' This local hides the class field of the same name. CuentaPago,
                ' CreateOperacionPago, ConvertPagotoCFDPago and UpdatePagoGen below all run on
                ' this new instance, while earlier records are read through Me.
                Dim RecepcionPagoBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL()


                If OperacionList.Count > 0 Then

                    ' A Nothing entry is rejected before the loop, because every check below
                    ' dereferences the item. An empty list skips to the else branch and its
                    ' "select at least one invoice" error.
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If
                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    ' The first invoice fixes the RFC and client id that every invoice must share
                    ' and that the client lookup uses. If its Receptor is Nothing, this line
                    ' throws and the Catch reports it.
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc
                    Dim lIDCliente As Integer = OperacionList(0).IDCliente

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim listmoneda As List(Of CLS_CFDIMoneda)
                    Dim monedabusines As New Business.CLS_CFDIMonedaBAL
                    listmoneda = monedabusines.GetMonedas()
                    FrmCFDIPagos.Monedas = listmoneda



                    For Each ite As CLS_OperacionInfo In OperacionList
                        Dim Itemdoc As New CLS_DoctoRelacionado
                        Dim docRelacionados As New List(Of CLS_DoctoRelacionado)
                        Dim saldo1 As Double = 0
                        ' Reset for each invoice, so an installment or paid amount found for one
                        ' UUID never carries into the next invoice.
                        contparcialidades = 0
                        imppagado = 0

                        ' Scans every earlier record returned for this UUID. Each record whose
                        ' IdDocumento equals the UUID overwrites both values, so the last match
                        ' wins. Example: stored installments "1" then "2", with 400 paid on the
                        ' second, leave 2 and 400. A blank NumParcialidad gives 0, which later
                        ' becomes installment 1. Unlike the other variants, the stored number is
                        ' kept as is rather than increased by one.
                        docRelacionados = Me.RecepcionPagoBAL.GetDocumentsByUUID(ite.UUID)
                        If docRelacionados IsNot Nothing Then
                            For Each itemdoccont As CLS_DoctoRelacionado In docRelacionados
                                If itemdoccont.IdDocumento = ite.UUID Then
                                    contparcialidades = If(String.IsNullOrWhiteSpace(itemdoccont.NumParcialidad), 0, itemdoccont.NumParcialidad)
                                    imppagado = itemdoccont.ImpPagado
                                End If
                            Next
                        End If

                        ' Only income comprobantes are accepted. Each must have a receiver whose
                        ' non-empty RFC equals the first invoice's RFC. The first invoice that
                        ' fails aborts the whole run, and nothing is shown or saved.
                        If ite.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If ite.Receptor Is Nothing OrElse ite.Receptor.Rfc = "" OrElse ite.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                        End If

                        ' An invoice without cxcFolioPoliza has not been posted to the ledger, so
                        ' the run stops before any ledger balance is read for it.
                        If String.IsNullOrEmpty(ite.cxcFolioPoliza) Then
                            Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", ite.Id))
                        End If

                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        ' IDCliente 0 means the client is looked up by RFC alone; otherwise RFC
                        ' and client id together select the client record.
                        If lIDCliente = 0 Then
                            clienteInfo = ClienteBAL.GetClient(lRFC)
                        Else
                            clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                        End If


                        ' The client's receivable account is required because the ledger balance
                        ' is read from it. A missing client or a blank account aborts the run,
                        ' with the RFC in the message.
                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(ite.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            ' Reads the balance of this invoice's folio in the receivable account,
                            ' from the invoice's own book over gSinfConnectionString. This
                            ' overload receives no series, unlike the one GenerarPago calls. A
                            ' result of zero makes ImpSaldoAnt fall back to TotalImporte.
                            saldo1 = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, ite.FolioNumber))
                        End If


                        ' The match ignores case, so "pesos" or "PESOS" becomes MXN before the
                        ' decimals lookup and the MXN comparisons below. The change is made on the
                        ' object in the caller's list, so the caller sees it too.
                        If String.Compare(ite.Moneda, "PESOS", True) = 0 Then ite.Moneda = "MXN"

                        Dim NumDececimales As Integer = 2
                        ' Decimal places for the invoice currency as the form reports them from
                        ' the catalog; the initial 2 is replaced by that answer.
                        NumDececimales = FrmCFDIPagos.Decimales(ite.Moneda)

                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = ite.UUID
                        Itemdoc.Serie = ite.FolioSerie
                        Itemdoc.Folio = ite.FolioNumber
                        Itemdoc.MonedaDR = ite.Moneda
                        ' The document gets an exchange rate only when its currency differs from
                        ' the first invoice's, which is also the payment currency set below. Equal
                        ' currencies give an empty string. Example: payment in USD and this
                        ' invoice in MXN at Paridad 18.5 gives "18.5".
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> ite.Moneda, ite.Paridad, ""))

                        Itemdoc.MetodoDePagoDR = ite.MetodoPago
                        ' Uses the stored installment, or 1 when none was found or the stored one
                        ' was 0.
                        Itemdoc.NumParcialidad = CStr(If(contparcialidades > 0, contparcialidades, 1))
                        ' The previous balance is the ledger balance, or the invoice total when
                        ' the ledger reports 0. The next line rewrites this text after converting
                        ' and rounding it.
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldo1 = 0, ite.TotalImporte, saldo1))


                        ' For a non-MXN invoice with a positive Paridad, the balance is divided by
                        ' Paridad; otherwise it is kept. Either way it is rounded to the
                        ' currency's decimals. Example: a ledger balance of 18,500 for a USD
                        ' invoice at 18.5 with 2 decimals gives 1000.00; an MXN balance of
                        ' 1234.567 gives 1234.57.
                        Itemdoc.ImpSaldoAnt = Math.Round(IIf(String.Compare(ite.Moneda, "MXN", True) <> 0 AndAlso ite.Paridad > 0, Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), ite.Paridad), Convert.ToDecimal(Itemdoc.ImpSaldoAnt)), NumDececimales)

                        ' PUE invoices pay the whole previous balance. Other methods take the
                        ' amount paid stored in the earlier record, or "0" when there is none.
                        ' Example: non-PUE with 400 stored gives 400; PUE with a balance of
                        ' 1000.00 gives 1000.00.
                        Itemdoc.ImpPagado = CStr(IIf(ite.MetodoPago <> "PUE", If(imppagado > 0, imppagado, "0"), Itemdoc.ImpSaldoAnt))

                        ' Remaining balance is previous minus paid, rounded to the currency's
                        ' decimals. Example: 1000.00 - 400 = 600.00, and a PUE row always ends at
                        ' 0.
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)
                        ListDoct.Add(Itemdoc)
                    Next
                    ' Rows reach the grid only after every invoice has passed its checks, so a
                    ' rejected invoice means the editor is never shown.
                    FrmCFDIPagos.SetDocuments(ListDoct)

                    FrmCFDIPagos.Pago.Id = 0
                    ' The payment date is the local current time in the yyyy-MM-ddTHH:mm:ss
                    ' pattern. Currency and form of payment are taken from the first invoice.
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    ' MXN payments leave TipoCambioP empty; any other currency takes the first
                    ' invoice's Paridad as text. GenerarPago writes "1" here instead of an empty
                    ' string.
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    ' Bank, ordering-account and payment-chain fields start empty so the user can
                    ' fill them in the editor.
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC

                    'getSetCuenta
                    Dim Cuenta As String
                    ' The account comes from the payment being re-stamped, and its box is
                    ' disabled. The ImpPagado column is also made read-only, so the user cannot
                    ' change the account or the amounts computed above.
                    Cuenta = RecepcionPagoBAL.CuentaPago(IDP)
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = Cuenta.ToString
                    FrmCFDIPagos.CuentaPagoButtonEdit.Enabled = False
                    FrmCFDIPagos.DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    ' On Cancel nothing is stamped or saved, and OperacionPago is left as passed
                    ' in. The function ends without a Return, which gives False.
                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then


                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)
                        lExtras = FrmCFDIPagos.UUIDRelacionado
                        ' The new operation is built from the first invoice's issuing postal code,
                        ' receiver RFC and name, fiscal residence and tax registration id, plus
                        ' the related UUID text.
                        OperacionPago = RecepcionPagoBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, lExtras, "", Nothing, "")
                        ' The client id is copied only when the invoices had one; 0 leaves
                        ' whatever CreateOperacionPago set.
                        If lIDCliente > 0 Then
                            OperacionPago.IDCliente = lIDCliente
                        End If

                        Dim recepcionBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                        Dim pagoGeneral As CLS_Pago
                        ' The existing payment IDP supplies the comprobante id and book. Reading
                        ' that comprobante gives the folio number, so the new stamp keeps the old
                        ' folio.
                        pagoGeneral = recepcionBAL.GetComplementoByNumDoc(IDP)
                        Dim Comprabal As New BusinessLayer.CLS_ComprobanteBAL
                        Dim compBusinessCheck As New CLS_ComprobanteInfo
                        Dim compBusinessCheck2 As New CLS_ComprobanteInfo
                        compBusinessCheck.Id = pagoGeneral.ComprobanteId
                        compBusinessCheck.ComprobanteBookId = pagoGeneral.ComprobanteBookId
                        compBusinessCheck = Comprabal.GetComprobante(compBusinessCheck)
                        OperacionPago.FolioNumber = compBusinessCheck.FolioNumber


                        Dim _ComprobanteDAO As New CLS_OperacionDAO
                        Dim OperacionBusiness = New BusinessLayer.CLS_SerieBAL
                        ' The folio series selects the series record. The operation registered
                        ' under that series and folio is then looked up, and its Id is put on
                        ' OperacionPago, so the new stamp is tied to the existing operation.
                        Dim seriesItems As CLS_SerieInfo = OperacionBusiness.GetSeriesBySerie(compBusinessCheck.FolioSeries)
                        Dim OperInfocheck As CLS_OperacionInfo = _ComprobanteDAO.GetOperacionBySerieFolioOper(seriesItems, OperacionPago)
                        OperacionPago.Id = OperInfocheck.Id

                        ' Stamps the payment, tags the comprobante with the series' OperationType
                        ' and saves it. UpdatePagoGen then points payment IDP at the new
                        ' comprobante id and book and at the operation id.
                        compBusinessCheck2 = RecepcionPagoBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagoBAL.ConvertPagotoCFDPago(lPagoList), Nothing, Nothing)
                        compBusinessCheck2.OperationType = CType(seriesItems.OperationType, Integer)
                        Comprabal.Save(compBusinessCheck2, Nothing)
                        If compBusinessCheck2 IsNot Nothing Then
                            RecepcionPagoBAL.UpdatePagoGen(IDP, compBusinessCheck2.Id, compBusinessCheck2.ComprobanteBookId, OperacionPago.Id)
                        End If

                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If

            End Using
        Catch ex As Exception
            ' Any failure, including the validation throws above, is shown with a GenerarPago
            ' prefix, and the function returns False.
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)))
        End Try

    End Function
    ''' <summary>
    ''' Standard variant. Installments count earlier payments whose stamped comprobante is not
    ''' cancelled, and invoice keys go to TableAux. The issuing branch is taken from the editor.
    ''' After stamping, an accounting entry may be posted according to configuration and the period
    ''' lock. When SeEnviaAlGenerar is True, the saved payment is emailed to the valid receiver
    ''' addresses. Returns True after saving; cancel or error returns False.
    ''' </summary>
    Public Function GenerarPago(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional OmitirSplash As Boolean = False, Optional IDP As Integer = 0, Optional SeEnviaAlGenerar As Boolean = False, Optional SucursalId As String = "") As Boolean
        Try

            Dim lExtras As String = String.Empty
            ' Status text is written before the configuration load so the user sees progress;
            ' SetProgramMessage pumps pending messages so the label repaints.
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            SetProgramMessage("Abriendo la edición del pago...")
            If OmitirSplash = False Then
                ' The wait form is opened only if it is not already visible, so a caller that
                ' already has one open keeps it.
                If SplashScreenManager1.IsSplashFormVisible = False Then
                    SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            End If
            Using FrmCFDIPagos As New xFEC1120010

                FrmCFDIPagos.RibbonPageGroupHerramientas.Visible = True
                FrmCFDIPagos.LayoutControlItemrelacionado.Visibility = LayoutVisibility.Always
                FrmCFDIPagos.LayoutControlItemUUIDRel.Visibility = LayoutVisibility.Always
                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim sucursalBAL As New BusinessLayer.CLS_SucursalBAL
                Dim sucursalList As New List(Of CLS_SurcursalInfo)


                Dim imppagado As Double = 0
                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc
                    Dim lIDCliente As Integer = OperacionList(0).IDCliente

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList

                    Dim lEmails As New List(Of String)
                    Dim lImp As New List(Of String)


                    'estructura para generar poliza automatica
                    createTableAuxPago()

                    Dim operacionBal As New CLS_OperacionBAL

                    For Each item As CLS_OperacionInfo In OperacionList

                        Dim Itemdoc As New CLS_DoctoRelacionado

                        ' The table was recreated just before the loop, so it holds only this
                        ' run's invoices, in list order. Each row is added before that invoice's
                        ' checks run, but a failing check ends the run before the table is ever
                        ' used.
                        AddFactAux(item)

                        Dim contparcialidades As Integer = 0
                        Dim saldo1 As Double = 0
                        Dim saldoInsoluto As Double = 0
                        Dim ComprobanteBusiness As New BusinessLayer.CLS_ComprobanteBAL
                        Dim montoPagadoMo As Double = 0
                        If item.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If item.Receptor Is Nothing OrElse item.Receptor.Rfc = "" OrElse item.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(item.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", item.Id))
                            End If
                            ' Counts installments. Each earlier record for this UUID is resolved
                            ' to its payment, and it counts only when that payment has a stamped
                            ' comprobante (both ids above 0) that is not cancelled. The new
                            ' installment is the count plus one. Example: three records, one
                            ' cancelled and one never stamped, count 1, so this payment becomes
                            ' installment 2.
                            Dim listdocrelaucuidbasica As List(Of CLS_DoctoRelacionado) = DocumentBAL.GetDocumentsByUUID(item.UUID)
                            If listdocrelaucuidbasica.Count > 0 Then
                                Dim pagogeneral1 As CLS_Pago
                                Dim ContParPagadas As Integer = 0
                                For Each reg As CLS_DoctoRelacionado In listdocrelaucuidbasica
                                    pagogeneral1 = DocumentBAL.GetComplementoByNumDoc(reg.OperacionId)
                                    If pagogeneral1 IsNot Nothing AndAlso pagogeneral1.ComprobanteId > 0 AndAlso pagogeneral1.ComprobanteBookId > 0 Then
                                        Dim compBusinessCheck As CLS_ComprobanteInfo = ComprobanteBusiness.GetComprobanteByBookIdNum_Doc(pagogeneral1.ComprobanteId, pagogeneral1.ComprobanteBookId)
                                        If Not compBusinessCheck.IsCancelled Then
                                            ContParPagadas = ContParPagadas + 1
                                        End If
                                    End If
                                Next
                                contparcialidades = ContParPagadas + 1
                                ' Last is the final record in the order GetDocumentsByUUID returns
                                ' it. montoPagadoMo takes the smaller of that record's paid and
                                ' remaining amounts. Example: paid 600 and remaining 400 give 400.
                                saldo1 = listdocrelaucuidbasica.Last.ImpSaldoInsoluto
                                montoPagadoMo = IIf(listdocrelaucuidbasica.Last.ImpPagado > listdocrelaucuidbasica.Last.ImpSaldoInsoluto, listdocrelaucuidbasica.Last.ImpSaldoInsoluto, listdocrelaucuidbasica.Last.ImpPagado)
                            End If

                        End If
                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        If lIDCliente = 0 Then
                            clienteInfo = ClienteBAL.GetClient(lRFC)
                        Else
                            clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                        End If

                        ' The receivable account is required. The ledger balance read from it, by
                        ' series and folio in the invoice's book, becomes saldo1, so ImpSaldoAnt
                        ' below is based on the ledger.
                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(item.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            saldo1 = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, item.FolioSerie, item.FolioNumber))
                        End If

                        totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, item.TotalImporte)
                        ' An empty currency is treated as MXN, as is PESOS in any letter case.
                        If String.Compare(item.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(item.Moneda) Then item.Moneda = "MXN"

                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(item.Moneda)

                        ' This variant keeps the invoice's operation id on the row, while the
                        ' other builders write 0.
                        Itemdoc.Id = item.Id
                        Itemdoc.IdDocumento = item.UUID
                        Itemdoc.Serie = item.FolioSerie
                        Itemdoc.Folio = item.FolioNumber
                        Itemdoc.MonedaDR = item.Moneda
                        ' A document in the payment currency gets "1" rather than an empty string;
                        ' one in a different currency gets the invoice's Paridad as text.
                        Itemdoc.TipoCambioDR = CStr(If(OperacionList(0).Moneda <> item.Moneda, item.Paridad, "1"))
                        ' The invoice's own rate is stored separately, even when TipoCambioDR is
                        ' "1".
                        Itemdoc.TipoCambioFactura = item.Paridad
                        Itemdoc.MetodoDePagoDR = item.MetodoPago
                        ' With no earlier records, contparcialidades stays 0. Non-PUE invoices
                        ' then start at installment "1", and PUE invoices get an empty number. Any
                        ' earlier record makes it at least 1, because it is the counted payments
                        ' plus one.
                        Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(item.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldo1 = 0.0, item.TotalImporte, saldo1))

                        ' A foreign-currency balance with a positive Paridad is divided by the
                        ' rate, then rounded to the currency's decimals; MXN or a missing rate is
                        ' only rounded. Example: 18,500 at 18.5 with 2 decimals is 1000.00.
                        If String.Compare(item.Moneda, "MXN", True) <> 0 AndAlso item.Paridad > 0 Then
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), item.Paridad), NumDececimales))
                        Else
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                        End If

                        ' PUE pays the full previous balance and leaves 0 outstanding. Other
                        ' methods start at 0 paid so the user can enter the amount. Example: a
                        ' non-PUE balance of 1000.00 gives paid 0 and remaining 1000.00.
                        Itemdoc.ImpPagado = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)

                        ListDoct.Add(Itemdoc)

                        ' Each non-empty previous balance is collected in row order and later
                        ' handed to the form as ImpSaldoAntList.
                        If Not String.IsNullOrEmpty(Itemdoc.ImpSaldoAnt) Then lImp.Add(Itemdoc.ImpSaldoAnt)


                        ' Addresses from every invoice are kept, repeats included. They are
                        ' checked and joined only after saving, and only when SeEnviaAlGenerar is
                        ' True.
                        If Not String.IsNullOrEmpty(item.Receptor.Email) Then
                            lEmails.Add(item.Receptor.Email)
                        End If

                    Next
                    ' Besides the rows, the form receives the invoice list itself through
                    ' OperacionListPropina.
                    FrmCFDIPagos.OperacionListPropina = OperacionList
                    FrmCFDIPagos.SetDocuments(ListDoct)

                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    ' Unlike TimbrarPago, an MXN payment gets "1" as its exchange rate instead of
                    ' an empty string.
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "1", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    ' The first invoice's issuing branch fills the editor's branch fields. After
                    ' OK, the branch selected there (S_SucursalInfo) supplies the postal code of
                    ' the new operation.
                    FrmCFDIPagos.CodigoPostalSucursal = OperacionList(0).ExpedidoEn.CodigoPostal
                    FrmCFDIPagos.NombreSucursal = OperacionList(0).ExpedidoEn.Nombre
                    ' The default payment account comes from configuration; unlike TimbrarPago,
                    ' the box stays editable.
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)
                    FrmCFDIPagos.ImpSaldoAntList = lImp
                    ' The wait form is closed before the modal editor opens and shown again after
                    ' OK, so it never covers the dialog.
                    If OmitirSplash = False Then
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If
                    End If

                    ' Cancel returns False with nothing stamped, posted or saved.
                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then
                        If OmitirSplash = False Then
                            If SplashScreenManager1.IsSplashFormVisible = False Then
                                SplashScreenManager1.ShowWaitForm()
                            End If
                        End If


                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)
                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        End If

                        ' A blank fiscal residence or tax registration id on the first invoice is
                        ' filled from the editor. This changes the caller's object, and the values
                        ' then flow into CreateOperacionPago.
                        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                            OperacionList(0).ResidenciaFiscal = CStr(FrmCFDIPagos.ResidenciaFiscalButtonEdit.EditValue)
                        End If

                        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                            OperacionList(0).NumRegIdTrib = CStr(FrmCFDIPagos.NumRegIdTextEdit.EditValue)
                        End If

                        Dim sucursalInfo_Cfd As New CLS_SurcursalInfo
                        sucursalInfo_Cfd = FrmCFDIPagos.S_SucursalInfo
                        lExtras = FrmCFDIPagos.UUIDRelacionado
                        OperacionPago = DocumentBAL.CreateOperacionPago(sucursalInfo_Cfd.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, lExtras, "", Nothing, "")
                        ' Regime and fiscal address are not among CreateOperacionPago's arguments,
                        ' so they are copied from the first invoice onto the new receiver
                        ' afterwards.
                        OperacionPago.Receptor.RegimenFiscalReceptor = OperacionList(0).Receptor.RegimenFiscalReceptor
                        OperacionPago.Receptor.DomicilioFical = OperacionList(0).Receptor.DomicilioFical

                        If lIDCliente > 0 Then
                            OperacionPago.IDCliente = lIDCliente
                        End If


                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        End If


                        ' Stamping happens before the entry is posted, because the period check
                        ' below compares against the stamp date.
                        Dim pago As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), Nothing, Nothing)

                        '===========================================
                        'Generar la Poliza Contable 
                        '===========================================
                        If gGeneralConfig.CxCContabilizaAutomatica Then
                            Dim pvBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
                            Dim pvInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo
                            ' The process period comes from two project variables and becomes day
                            ' 1 of that month. A stamp date earlier than that day means the period
                            ' is locked, and no entry is posted. Example: with process month 3, a
                            ' stamp in month 2 of the same year is locked, while one in month 3 or
                            ' later posts. A month outside 1 to 12 makes the Date constructor
                            ' throw into the Catch.
                            pvInfo = pvBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
                            Dim MesProceso = pvInfo.NumeroValue

                            pvInfo = pvBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
                            Dim AnioProceso = pvInfo.NumeroValue
                            Dim fechaProceso As New Date(AnioProceso, MesProceso, 1)
                            Dim BloqueoMesAnt As Boolean = Date.Compare(fechaProceso, pago.FechaTimbrado) > 0

                            If Not BloqueoMesAnt Then
                                ' Mode 0 posts the standard entry using the invoice table and
                                ' the stamp date. Mode 1 posts nothing. Mode 2 posts the
                                ' DorlaTix entry without the table.
                                If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Normal'
                                    If OmitirSplash = False Then
                                        SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    End If
                                    OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago(FrmCFDIPagos.Pago, False, lIDCliente, TableAux, pago.FechaTimbrado)
                                Else
                                    Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                        Case 1
                                        Case 2
                                            If OmitirSplash = False Then
                                                SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                            End If

                                            OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago_DorlaTix(FrmCFDIPagos.Pago, False, lIDCliente)
                                    End Select
                                End If
                            End If
                        Else

                            ' Without automatic posting, an entry is still posted when
                            ' ProcesoPagosAldevia is True, with Date.MinValue as the date.
                            If ProcesoPagosAldevia() Then
                                If OmitirSplash = False Then
                                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                End If
                                OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago(FrmCFDIPagos.Pago, False, lIDCliente, TableAux, Date.MinValue)
                            End If
                        End If
                        'se manda a guardar hasta despues de crear o no la poliza para guardar el folio en la muestra
                        'para que tambien actualiza la tabla comprobanteOperacion

                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        End If
                        ' The payment is saved with the operation id that CreateOperacionPago left
                        ' on OperacionPago. Only afterwards do Id and BookId switch to the
                        ' operation of the stamped comprobante, and the operation is saved
                        ' carrying cxcFolioPoliza.
                        FrmCFDIPagos.Pago.OperacionId = OperacionPago.Id
                        ' Save returns the new payment id. lPagoList(0) is the editor's Pago
                        ' object itself, so the id is visible through both references.
                        lPagoList(0).Id = DocumentBAL.Save(lPagoList)
                        OperacionPago.Id = pago.OperationId
                        OperacionPago.BookId = pago.OperationBookId
                        operacionBal.Save(OperacionPago)

                        ' Links the saved payment to its comprobante id and book and to the
                        ' operation id, all of which exist only after the steps above.
                        If pago IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(lPagoList(0).Id, pago.Id, pago.ComprobanteBookId, OperacionPago.Id)
                        End If
                        ' Valid addresses are trimmed and joined with semicolons, and invalid ones
                        ' are dropped. Example: entries A, an invalid one, and B give "A;B". If
                        ' none is valid, no mail is sent.
                        If SeEnviaAlGenerar Then
                            Dim lstrEmail As String = ""
                            For Each itm As String In lEmails
                                If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(itm.Trim) Then
                                    lstrEmail += IIf(String.IsNullOrEmpty(lstrEmail), itm.Trim(), String.Format(";{0}", itm.Trim()))
                                End If
                            Next
                            If Not String.IsNullOrEmpty(lstrEmail) Then
                                DocumentBAL.EnvioCorreoPago(lPagoList(0).Id, lstrEmail, False, False, False, "", "")
                            End If
                        End If
                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using
        Catch ex As Exception
            ' The wait form is closed only if this run was allowed to use it and it is still
            ' visible.
            If OmitirSplash = False AndAlso SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            ' The error is shown with an information icon, and the function returns False.
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Variant that always shows the wait form and looks the client up by RFC only. It numbers
    ''' installments by counting every earlier record and always posts the Aldevia accounting
    ''' entry.
    ''' </summary>
    Public Function GenerarPago_Aldevia(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Try
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            SetProgramMessage("Abriendo la edición del pago...")
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")

            Using FrmCFDIPagos As New xFEC1120010
                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL

                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList

                    For Each ite As CLS_OperacionInfo In OperacionList
                        Dim Itemdoc As New CLS_DoctoRelacionado
                        Dim docRelacionados As New List(Of CLS_DoctoRelacionado)
                        Dim contparcialidades As Integer = 0
                        Dim saldo1 As Double = 0
                        Dim montoPagadoMo As Double = 0

                        If ite.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If ite.Receptor Is Nothing OrElse ite.Receptor.Rfc = "" OrElse ite.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(ite.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", ite.Id))
                            End If

                            ' Earlier records are counted without looking up their payments, so
                            ' cancelled payments count too. Example: two earlier records, one
                            ' cancelled, give installment 3.
                            docRelacionados = DocumentBAL.GetDocumentsByUUID(ite.UUID)
                            If docRelacionados.Count > 0 Then
                                contparcialidades = docRelacionados.Count + 1
                                saldo1 = docRelacionados.Last.ImpSaldoInsoluto
                                montoPagadoMo = IIf(docRelacionados.Last.ImpPagado > docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpPagado)
                            End If

                        End If
                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = ClienteBAL.GetClient(lRFC)

                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(ite.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            ' This two-argument overload reads the balance by folio alone, from
                            ' the invoice's book.
                            saldo1 = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, ite.FolioNumber))
                        End If

                        totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, ite.TotalImporte)
                        If String.Compare(ite.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(ite.Moneda) Then ite.Moneda = "MXN"

                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(ite.Moneda)

                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = ite.UUID
                        Itemdoc.Serie = ite.FolioSerie
                        Itemdoc.Folio = ite.FolioNumber
                        Itemdoc.MonedaDR = ite.Moneda
                        ' The same currency gives an empty TipoCambioDR, as in TimbrarPago.
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> ite.Moneda, ite.Paridad, ""))

                        Itemdoc.MetodoDePagoDR = ite.MetodoPago
                        Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(ite.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))
                        ' There is no division by Paridad here; the previous balance is only
                        ' rounded to the currency's decimals, so a foreign-currency row keeps the
                        ' unit GetSaldoFactura returns. Example: 1234.567 with 2 decimals becomes
                        ' 1234.57.
                        Itemdoc.ImpSaldoAnt = CStr(Math.Round(IIf(saldo1 = 0.0, ite.TotalImporte, saldo1), NumDececimales))

                        ' PUE pays the whole balance; other methods start at 0 for the user to
                        ' fill.
                        Itemdoc.ImpPagado = CStr(IIf(ite.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)
                        ListDoct.Add(Itemdoc)
                    Next
                    FrmCFDIPagos.SetDocuments(ListDoct)

                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    ' The default account comes from configuration, and the account box stays
                    ' editable.
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then

                        If SplashScreenManager1.IsSplashFormVisible = False Then
                            SplashScreenManager1.ShowWaitForm()
                        End If

                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)

                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        ' The operation gets no related UUID text, no client id and no receiver
                        ' regime or address, unlike in GenerarPago.
                        OperacionPago = DocumentBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")

                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

                        Dim pago As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), Nothing, Nothing)

                        SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                        ' The entry is posted for every accepted payment through
                        ' GenerarPolizaPago_Aldevia, with no period check or mode switch. Its
                        ' folio is stored on the operation saved below.
                        OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago_Aldevia(FrmCFDIPagos.Pago, False)
                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        ' Same save order as GenerarPago: first the payment with the operation id
                        ' from CreateOperacionPago, then the operation with the stamped
                        ' comprobante's ids, then the link.
                        FrmCFDIPagos.Pago.OperacionId = OperacionPago.Id
                        lPagoList(0).Id = DocumentBAL.Save(lPagoList)

                        Dim operacionBal As New CLS_OperacionBAL
                        OperacionPago.Id = pago.OperationId
                        OperacionPago.BookId = pago.OperationBookId
                        operacionBal.Save(OperacionPago)

                        If pago IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(lPagoList(0).Id, pago.Id, pago.ComprobanteBookId, OperacionPago.Id)
                        End If

                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using
        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            ' Errors carry the GenerarPago_Aldevia prefix and use the default message box style.
            MessageBox.Show((String.Format("GenerarPago_Aldevia: {0}", ex.Message)))
        End Try
    End Function

    ''' <summary>
    ''' Variant for the xFEC1120010gsm editor. How the ledger balance is read depends on
    ''' idCxCProcesoDeContabilizacion. Mode 0 requires the client's receivable account. Mode 2
    ''' takes the client from the DorlaTix lookup by RFC and trade name. Mode 1 keeps the
    ''' last earlier record's outstanding balance.
    ''' </summary>
    Public Function GenerarPagoGSM_copiaFrm(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Try

            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            SetProgramMessage("Abriendo la edición del pago...")
            If OmitirSplash = False Then
                If SplashScreenManager1.IsSplashFormVisible = False Then
                    SplashScreenManager1.ShowWaitForm()
                End If

                SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            End If
            ' Uses the xFEC1120010gsm editor. Apart from the mode-dependent balance and entry
            ' logic, it follows GenerarPago, but without TableAux, branch selection, receiver
            ' regime or email.
            Using FrmCFDIPagos As New xFEC1120010gsm


                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL

                Dim montoTotal As Double = 0
                If OperacionList.Count > 0 Then
                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList
                    For Each ite As CLS_OperacionInfo In OperacionList
                        Dim docRelacionados As New List(Of CLS_DoctoRelacionado)
                        Dim Itemdoc As New CLS_DoctoRelacionado
                        Dim contparcialidades As Integer = 0
                        Dim saldo1 As Double = 0
                        Dim montoPagadoMo As Double = 0
                        Dim ComprobanteBusiness As New BusinessLayer.CLS_ComprobanteBAL
                        Dim monto As Double = 0
                        If ite.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If ite.Receptor Is Nothing OrElse ite.Receptor.Rfc = "" OrElse ite.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(ite.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", ite.Id))
                            End If
                            ' Installments are counted as in GenerarPago: only earlier payments
                            ' with a stamped, non-cancelled comprobante add one.
                            docRelacionados = DocumentBAL.GetDocumentsByUUID(ite.UUID)
                            If docRelacionados.Count > 0 Then
                                Dim ContParPagadas As Integer = 0
                                For Each itemdoccont As CLS_DoctoRelacionado In docRelacionados
                                    Dim compBusiness As New CLS_ComprobanteInfo
                                    Dim pagogeneral As New CLS_Pago
                                    pagogeneral = DocumentBAL.GetComplementoByNumDoc(itemdoccont.OperacionId)
                                    If pagogeneral IsNot Nothing AndAlso pagogeneral.ComprobanteId > 0 AndAlso pagogeneral.ComprobanteBookId > 0 Then
                                        compBusiness = ComprobanteBusiness.GetComprobanteByBookIdNum_Doc(pagogeneral.ComprobanteId, pagogeneral.ComprobanteBookId)


                                        If Not compBusiness.IsCancelled Then
                                            ContParPagadas = ContParPagadas + 1
                                        End If
                                    End If
                                Next
                                contparcialidades = ContParPagadas + 1
                                saldo1 = docRelacionados.Last.ImpSaldoInsoluto
                                montoPagadoMo = IIf(docRelacionados.Last.ImpPagado > docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpPagado)
                            End If
                        End If

                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        ' The client is always looked up by RFC alone here; in mode 2 it is
                        ' replaced below.
                        Dim clienteInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = ClienteBAL.GetClient(lRFC)

                        ' The ledger reader is prepared for every invoice, including mode 1, where
                        ' no balance is read from it.
                        Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(ite.BookId)

                        pol.ConnectionString = gSinfConnectionString


                        ' Mode 0 reads the balance by folio alone from the client's receivable
                        ' account, after requiring that account.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                            If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                                Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                            Else


                                saldo1 = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, ite.FolioNumber))
                            End If
                        End If

                        ' In mode 2 the client comes from CLS_ContabilizaBAL, using the RFC and
                        ' the first invoice's trade name. MXN invoices use that client's account,
                        ' and USD invoices use the account returned for foreign currency. These
                        ' exact comparisons run before PESOS is normalised, so other text,
                        ' including PESOS or empty, keeps the last record's balance, or 0, which
                        ' falls back to the invoice total.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                            clienteInfo = Nothing
                            Dim bal As New BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                            clienteInfo = bal.GetClient(lRFC, OperacionList(0).Receptor.NombreComercial)
                            If ite.Moneda = "MXN" Then
                                saldo1 = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, ite.FolioNumber))
                            End If
                            If ite.Moneda = "USD" Then
                                Dim lCveCtaContableMXN As String = bal.ObtenClienteCveCtaContableMonedaExtranjera(clienteInfo.RFC, clienteInfo.NombreComercial)
                                saldo1 = CDbl(pol.GetSaldoFactura(lCveCtaContableMXN, ite.FolioNumber))
                            End If
                        End If

                        totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, ite.TotalImporte)
                        If String.Compare(ite.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(ite.Moneda) Then ite.Moneda = "MXN"

                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(ite.Moneda)

                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = ite.UUID
                        Itemdoc.Serie = ite.FolioSerie
                        Itemdoc.Folio = ite.FolioNumber
                        Itemdoc.MonedaDR = ite.Moneda
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> ite.Moneda, ite.Paridad, ""))
                        Itemdoc.TipoCambioFactura = ite.Paridad

                        Itemdoc.MetodoDePagoDR = ite.MetodoPago
                        Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(ite.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldo1 = 0.0, ite.TotalImporte, saldo1))


                        ' Conversion depends on the mode. Mode 0 divides a foreign balance by
                        ' Paridad and rounds; mode 2 only rounds, in both branches; mode 1 keeps
                        ' the unrounded text. Example: 18,500 at 18.5 becomes 1000.00 in mode 0
                        ' and 18500.00 in mode 2.
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                            If String.Compare(ite.Moneda, "MXN", True) <> 0 AndAlso ite.Paridad > 0 Then
                                Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), ite.Paridad), NumDececimales))
                            Else
                                Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                            End If
                        End If


                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                            If String.Compare(ite.Moneda, "MXN", True) <> 0 AndAlso ite.Paridad > 0 Then
                                Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                            Else
                                Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                            End If
                        End If

                        Itemdoc.ImpPagado = CStr(IIf(ite.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        ' The remaining balance is rounded in every mode, even when ImpSaldoAnt
                        ' itself was left unrounded.
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)
                        ListDoct.Add(Itemdoc)
                    Next
                    FrmCFDIPagos.OperacionListPropina = OperacionList
                    FrmCFDIPagos.SetDocuments(ListDoct)

                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)
                    If OmitirSplash = False Then
                        If SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.CloseWaitForm()
                        End If
                    End If


                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then

                        If OmitirSplash = False Then
                            If SplashScreenManager1.IsSplashFormVisible = False Then
                                SplashScreenManager1.ShowWaitForm()
                            End If
                        End If
                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)
                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        End If
                        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                            OperacionList(0).ResidenciaFiscal = CStr(FrmCFDIPagos.ResidenciaFiscalButtonEdit.EditValue)
                        End If

                        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                            OperacionList(0).NumRegIdTrib = CStr(FrmCFDIPagos.NumRegIdTextEdit.EditValue)
                        End If


                        ' No related UUID text and no client id are passed on here.
                        OperacionPago = DocumentBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")

                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")
                        End If

                        Dim pago As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), Nothing, Nothing)

                        '===========================================
                        'Generar la Poliza Contable 
                        '===========================================
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Normal'
                            If OmitirSplash = False Then
                                SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            End If
                            ' Mode 0 posts with client id 0, no invoice table and Date.MinValue as
                            ' the date; this variant has no period-lock check.
                            OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago(FrmCFDIPagos.Pago, False, 0, Nothing, Date.MinValue)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1
                                Case 2
                                    If OmitirSplash = False Then
                                        SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    End If

                                    ' Mode 2 also passes client id 0 rather than the invoices'
                                    ' client.
                                    OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago_DorlaTix(FrmCFDIPagos.Pago, False, 0)
                            End Select
                        End If

                        'se manda a guardar hasta despues de crear o no la poliza para guardar el folio en la muestra
                        'para que tambien actualiza la tabla comprobanteOperacion

                        If OmitirSplash = False Then
                            SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        End If
                        FrmCFDIPagos.Pago.OperacionId = OperacionPago.Id
                        lPagoList(0).Id = DocumentBAL.Save(lPagoList)
                        Dim operacionBal As New CLS_OperacionBAL
                        OperacionPago.Id = pago.OperationId
                        OperacionPago.BookId = pago.OperationBookId
                        operacionBal.Save(OperacionPago)

                        If pago IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(lPagoList(0).Id, pago.Id, pago.ComprobanteBookId, OperacionPago.Id)
                        End If

                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using
        Catch ex As Exception
            If OmitirSplash = False AndAlso SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            ' Errors carry the GenerarPagoGSM_copiaFrm prefix with an information icon.
            MessageBox.Show((String.Format("GenerarPagoGSM_copiaFrm: {0}", ex.Message)), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Function
    ''' <summary>
    ''' Writes a progress line to the status bar when one is assigned. Application.DoEvents
    ''' processes pending window messages so the caption repaints before the long steps that follow;
    ''' it also lets any other queued input run at that point.
    ''' </summary>
    Public Sub SetProgramMessage(Message As String)
        If ProgramMessageBarStaticItem IsNot Nothing Then
            ProgramMessageBarStaticItem.Caption = Message
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Opens the account help for sender, listing level-8 accounts of the accounting book filtered
    ''' to Categoriacuenta 'B'. The connection string is fetched once and kept in the shared global.
    ''' If it is still empty, the method throws, and nothing here catches that error.
    ''' </summary>
    Public Sub AyudaCuentasPago(sender As Object)
        If String.IsNullOrEmpty(gSinfConnectionString) Then gSinfConnectionString = GetSinfConnectionString()
        If String.IsNullOrEmpty(gSinfConnectionString) Then
            Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxX.")
        End If

        ' Both business objects share the one connection string. The help definition comes from
        ' the level-8 account query for the account book's name.
        Dim HelpBAL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP() With {.ConnectionString = gSinfConnectionString}
        Dim CuentaContableBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL() With {.ConnectionString = gSinfConnectionString}
        Dim mTabEstInfo As CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = HelpBAL.GetHelp(CuentaContableBAL.GetHelp_CuentaNivel8(CuentaContableBAL.Book_Name))
        Dim mHelp As New WinForms.eBook.CLS_PERFORMHELP(sender, mTabEstInfo, False, "Categoriacuenta = 'B'", 0)
        mHelp.PerformHelp()
    End Sub

    ''' <summary>
    ''' Uses the same help definition and filter as AyudaCuentasPago, but returns the rows as a
    ''' DataTable instead of showing them. The same empty-connection rule applies, with the
    ''' exception going to the caller.
    ''' </summary>
    Public Function GetCuentasBanco() As DataTable
        If String.IsNullOrEmpty(gSinfConnectionString) Then gSinfConnectionString = GetSinfConnectionString()
        If String.IsNullOrEmpty(gSinfConnectionString) Then
            Throw New Exception("No fue posible obtener el string de conexión del proyecto de CxX.")
        End If

        Dim HelpBAL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP() With {.ConnectionString = gSinfConnectionString}
        Dim CuentaContableBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL() With {.ConnectionString = gSinfConnectionString}
        Dim mTabEstInfo As CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = HelpBAL.GetHelp(CuentaContableBAL.GetHelp_CuentaNivel8(CuentaContableBAL.Book_Name))
        Return HelpBAL.GetHelpTable(mTabEstInfo, "Categoriacuenta = 'B'")
    End Function

    ''' <summary>
    ''' Variant with tips, on the xFEC1120110 editor. Each row carries a previous, paid and
    ''' remaining tip besides the amount. After OK it saves the operation before stamping, selects
    ''' an addenda for its receiver, comprobante type and order number, and copies the tip and grand
    ''' totals from the edited payment. The entry follows idCxCProcesoDeContabilizacion with the
    ''' invoices' client id, and there is no period lock.
    ''' </summary>
    Public Function GenerarPagoOASIS(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional OmitirSplash As Boolean = False, Optional IDP As Integer = 0) As Boolean
        Try
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            SetProgramMessage("Abriendo la edición del pago...")
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            Using FrmCFDIPagos As New xFEC1120110

                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim propinaInsoluta As Double = 0


                If OperacionList.Count > 0 Then

                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc
                    Dim lIDCliente As Integer = OperacionList(0).IDCliente

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList

                    For Each item As CLS_OperacionInfo In OperacionList

                        Dim Itemdoc As New CLS_DoctoRelacionado
                        propinaInsoluta = 0
                        Dim contparcialidades As Integer = 0
                        Dim saldo As Double = 0
                        Dim montoPagadoMo As Double = 0
                        ' Set when the invoice already has earlier payment records. It is used
                        ' below to zero the tip fields when such records exist but the last one
                        ' has no outstanding tip.
                        Dim pagoinsoluto As Boolean = False
                        Dim ComprobanteBusiness As New BusinessLayer.CLS_ComprobanteBAL
                        Dim monto As Double = 0

                        If item.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If item.Receptor Is Nothing OrElse item.Receptor.Rfc = "" OrElse item.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(item.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", item.Id))
                            End If

                            Dim docRelacionados As List(Of CLS_DoctoRelacionado) = DocumentBAL.GetDocumentsByUUID(item.UUID)

                            ' Installments are counted as in GenerarPago, over payments with a
                            ' stamped, non-cancelled comprobante.
                            If docRelacionados.Count > 0 Then
                                pagoinsoluto = True
                                Dim ContParPagadas As Integer = 0
                                For Each itemdoccont As CLS_DoctoRelacionado In docRelacionados
                                    Dim pagogeneral As CLS_Pago
                                    pagogeneral = DocumentBAL.GetComplementoByNumDoc(itemdoccont.OperacionId)
                                    If pagogeneral IsNot Nothing AndAlso pagogeneral.ComprobanteId > 0 AndAlso pagogeneral.ComprobanteBookId > 0 Then
                                        Dim compBusinessCheck As CLS_ComprobanteInfo = ComprobanteBusiness.GetComprobanteByBookIdNum_Doc(pagogeneral.ComprobanteId, pagogeneral.ComprobanteBookId)
                                        If Not compBusinessCheck.IsCancelled Then
                                            ContParPagadas = ContParPagadas + 1
                                        End If
                                    End If
                                Next
                                contparcialidades = ContParPagadas + 1
                                saldo = docRelacionados.Last.ImpSaldoInsoluto
                                montoPagadoMo = IIf(docRelacionados.Last.ImpPagado > docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpPagado)
                                ' The outstanding tip of the last record; 0 makes the previous tip
                                ' start from the invoice amounts below.
                                propinaInsoluta = docRelacionados.Last.PropinaInsoluto
                                monto = IIf(docRelacionados.Last.PropinaPagada > docRelacionados.Last.PropinaInsoluto, docRelacionados.Last.PropinaInsoluto, docRelacionados.Last.PropinaPagada)
                            End If

                        End If
                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        If lIDCliente = 0 Then
                            clienteInfo = ClienteBAL.GetClient(lRFC)
                        Else
                            clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                        End If

                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(item.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            saldo = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, item.FolioNumber))
                        End If

                        totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, item.TotalImporte)
                        If String.Compare(item.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(item.Moneda) Then item.Moneda = "MXN"
                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(item.Moneda)

                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = item.UUID
                        Itemdoc.Serie = item.FolioSerie
                        Itemdoc.Folio = item.FolioNumber
                        Itemdoc.MonedaDR = item.Moneda
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> item.Moneda, item.Paridad, ""))
                        Itemdoc.TipoCambioFactura = item.Paridad
                        Itemdoc.MetodoDePagoDR = item.MetodoPago
                        Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(item.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))
                        ' The previous tip is ExtraNumerico1 plus Propina when nothing is
                        ' outstanding, otherwise the outstanding tip. Example: 50 + 30 gives 80.
                        Itemdoc.PropinaAnt = CStr(IIf(propinaInsoluta = 0, item.ExtraNumerico1 + item.Propina, propinaInsoluta))
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldo = 0.0, item.TotalImporte, saldo))
                        ' The tip is converted with the same Paridad and decimals as the balance.
                        ' Example: a tip of 92.5 at 18.5 with 2 decimals becomes 5.00.
                        If String.Compare(item.Moneda, "MXN", True) <> 0 AndAlso item.Paridad > 0 Then
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), item.Paridad), NumDececimales))
                            Itemdoc.PropinaAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.PropinaAnt), item.Paridad), NumDececimales))
                        Else
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                            Itemdoc.PropinaAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.PropinaAnt), NumDececimales))

                        End If


                        Itemdoc.ImpPagado = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)
                        ' When earlier records exist and no tip is outstanding, the remaining tip,
                        ' the grand total and the previous tip all end at 0. PropinaPagada is set
                        ' from PropinaAnt before PropinaAnt is zeroed.
                        If propinaInsoluta = 0 And pagoinsoluto Then
                            Itemdoc.PropinaPagada = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.PropinaAnt))
                            Itemdoc.PropinaInsoluto = CStr(0)
                            Itemdoc.GranTotal = CStr(0)
                            Itemdoc.PropinaAnt = CStr(0)
                        Else
                            ' Otherwise PUE pays the whole tip and other methods start at 0.
                            ' Example: a tip of 80 gives paid 80 and remaining 0 for PUE, or paid
                            ' 0 and remaining 80 otherwise. GranTotal starts at 0 in both cases.
                            Itemdoc.PropinaPagada = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.PropinaAnt))
                            Itemdoc.PropinaInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.PropinaAnt), Convert.ToDecimal(Itemdoc.PropinaPagada)), NumDececimales)
                            Itemdoc.GranTotal = CStr(0)
                        End If

                        ListDoct.Add(Itemdoc)

                    Next

                    FrmCFDIPagos.OperacionListPropina = OperacionList
                    FrmCFDIPagos.SetDocuments(ListDoct)


                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then
                        If SplashScreenManager1.IsSplashFormVisible = False Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)
                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")

                        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                            OperacionList(0).ResidenciaFiscal = CStr(FrmCFDIPagos.ResidenciaFiscalButtonEdit.EditValue)
                        End If

                        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                            OperacionList(0).NumRegIdTrib = CStr(FrmCFDIPagos.NumRegIdTextEdit.EditValue)
                        End If


                        OperacionPago = DocumentBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")

                        ' Tip and grand total come back from the editor as text and are copied
                        ' only when not empty. CDec throws on non-numeric text, which ends in the
                        ' Catch.
                        If Not String.IsNullOrEmpty(lPagoList(0).TotalPropina) Then
                            OperacionPago.Propina = CDec(lPagoList(0).TotalPropina)
                        End If
                        If Not String.IsNullOrEmpty(lPagoList(0).GranTotalPago) Then
                            OperacionPago.GranTotal = CDec(lPagoList(0).GranTotalPago)
                        End If

                        Dim OperacionBal As New CLS_OperacionBAL
                        ' The operation is saved before stamping, and its new id is put on
                        ' OperacionPago, so the addenda lookup and the stamp work on a saved
                        ' operation. After stamping, Id is replaced by the comprobante's operation
                        ' id and the operation is saved again.
                        Dim idoper As Integer = OperacionBal.Save(OperacionPago)

                        OperacionPago.Id = idoper
                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

                        ' The addenda is chosen by the new operation's receiver RFC, comprobante
                        ' type id and order number, and is passed to the stamp.
                        Dim addendaPago As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionPago.Receptor.Rfc, OperacionPago.TipoComprobante.Id, OperacionPago.NumeroOrden)

                        Dim pago As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), addendaPago, Nothing)

                        '===========================================
                        'Generar la Poliza Contable 
                        '===========================================
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Normal'
                            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            ' Mode 0 passes the invoices' client id but no table, with
                            ' Date.MinValue as the date.
                            OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago(FrmCFDIPagos.Pago, False, lIDCliente, Nothing, Date.MinValue)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1
                                Case 2
                                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago_DorlaTix(FrmCFDIPagos.Pago, False, lIDCliente)
                            End Select
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        FrmCFDIPagos.Pago.OperacionId = OperacionPago.Id
                        lPagoList(0).Id = DocumentBAL.Save(lPagoList)

                        OperacionPago.Id = pago.OperationId
                        OperacionPago.BookId = pago.OperationBookId
                        OperacionBal.Save(OperacionPago)

                        If pago IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(lPagoList(0).Id, pago.Id, pago.ComprobanteBookId, OperacionPago.Id)
                        End If

                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using

        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            ' Errors are shown with a GenerarPago prefix and an information icon; the function
            ' returns False.
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GenerarPagoOASIS, with two differences. The previous tip also adds the invoice
    ''' lines whose Identificacion appears in CuentasPropinas. After saving, the payment is emailed
    ''' to the valid receiver addresses when SeEnviaAlGenerar is True.
    ''' </summary>
    Public Function GenerarPagoHotelGenerico(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, Optional OmitirSplash As Boolean = False, Optional IDP As Integer = 0, Optional SeEnviaAlGenerar As Boolean = False) As Boolean
        Try
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")
            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If
            SetProgramMessage("Abriendo la edición del pago...")
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")
            Using FrmCFDIPagos As New xFEC1120110

                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim propinaInsoluta As Double = 0


                If OperacionList.Count > 0 Then

                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc
                    Dim lIDCliente As Integer = OperacionList(0).IDCliente

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList


                    Dim lEmails As New List(Of String)

                    For Each item As CLS_OperacionInfo In OperacionList

                        Dim Itemdoc As New CLS_DoctoRelacionado
                        propinaInsoluta = 0
                        Dim contparcialidades As Integer = 0
                        Dim saldo As Double = 0
                        Dim montoPagadoMo As Double = 0
                        Dim pagoinsoluto As Boolean = False
                        Dim ComprobanteBusiness As New BusinessLayer.CLS_ComprobanteBAL
                        Dim monto As Double = 0

                        If item.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If item.Receptor Is Nothing OrElse item.Receptor.Rfc = "" OrElse item.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(item.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", item.Id))
                            End If

                            Dim docRelacionados As List(Of CLS_DoctoRelacionado) = DocumentBAL.GetDocumentsByUUID(item.UUID)

                            ' Installments are counted as in GenerarPago, and the last record
                            ' supplies the outstanding balance and tip.
                            If docRelacionados.Count > 0 Then
                                pagoinsoluto = True
                                Dim ContParPagadas As Integer = 0
                                For Each itemdoccont As CLS_DoctoRelacionado In docRelacionados
                                    Dim pagogeneral As CLS_Pago
                                    pagogeneral = DocumentBAL.GetComplementoByNumDoc(itemdoccont.OperacionId)
                                    If pagogeneral IsNot Nothing AndAlso pagogeneral.ComprobanteId > 0 AndAlso pagogeneral.ComprobanteBookId > 0 Then
                                        Dim compBusinessCheck As CLS_ComprobanteInfo = ComprobanteBusiness.GetComprobanteByBookIdNum_Doc(pagogeneral.ComprobanteId, pagogeneral.ComprobanteBookId)

                                        If Not compBusinessCheck.IsCancelled Then
                                            ContParPagadas = ContParPagadas + 1
                                        End If
                                    End If

                                Next
                                contparcialidades = ContParPagadas + 1
                                saldo = docRelacionados.Last.ImpSaldoInsoluto
                                montoPagadoMo = IIf(docRelacionados.Last.ImpPagado > docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpSaldoInsoluto, docRelacionados.Last.ImpPagado)
                                propinaInsoluta = docRelacionados.Last.PropinaInsoluto
                                monto = IIf(docRelacionados.Last.PropinaPagada > docRelacionados.Last.PropinaInsoluto, docRelacionados.Last.PropinaInsoluto, docRelacionados.Last.PropinaPagada)

                            End If

                        End If
                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        If lIDCliente = 0 Then
                            clienteInfo = ClienteBAL.GetClient(lRFC)
                        Else
                            clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                        End If

                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(item.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            ' The ledger balance is read by folio alone from the client's
                            ' receivable account in the invoice's book.
                            saldo = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, item.FolioNumber))
                        End If

                        totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, item.TotalImporte)
                        If String.Compare(item.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(item.Moneda) Then item.Moneda = "MXN"
                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(item.Moneda)

                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = item.UUID
                        Itemdoc.Serie = item.FolioSerie
                        Itemdoc.Folio = item.FolioNumber
                        Itemdoc.MonedaDR = item.Moneda
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> item.Moneda, item.Paridad, ""))
                        Itemdoc.TipoCambioFactura = item.Paridad
                        Itemdoc.MetodoDePagoDR = item.MetodoPago

                        Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(item.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))

                        Dim sumPropinas As Double = 0.0
                        Dim CuentasContables() As String = gGeneralConfig.CuentasPropinas.Split(","c)
                        For Each detalleitem As CLS_OperacionDetalleInfo In item.Detalle
                            If CuentasContables.Contains(detalleitem.Identificacion) Then
                                sumPropinas = sumPropinas + CDbl(detalleitem.Importe)
                            End If
                        Next


                        ' An outstanding tip from the last record takes precedence over the
                        ' recomputed sum.
                        Itemdoc.PropinaAnt = CStr(IIf(propinaInsoluta = 0, CDbl(item.Propina) + sumPropinas, propinaInsoluta))
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldo = 0.0, item.TotalImporte, saldo))
                        If String.Compare(item.Moneda, "MXN", True) <> 0 AndAlso item.Paridad > 0 Then
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), item.Paridad), NumDececimales))

                            Itemdoc.PropinaAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.PropinaAnt), item.Paridad), NumDececimales))
                        Else
                            Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), NumDececimales))
                            Itemdoc.PropinaAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.PropinaAnt), NumDececimales))

                        End If
                        Itemdoc.ImpPagado = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)
                        ' Same tip handling as GenerarPagoOASIS: earlier records with no
                        ' outstanding tip zero the tip fields, otherwise PUE pays the tip in full.
                        If propinaInsoluta = 0 And pagoinsoluto Then
                            Itemdoc.PropinaPagada = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.PropinaAnt))
                            Itemdoc.PropinaInsoluto = CStr(0)
                            Itemdoc.GranTotal = CStr(0)
                            Itemdoc.PropinaAnt = CStr(0)
                        Else
                            Itemdoc.PropinaPagada = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.PropinaAnt))
                            Itemdoc.PropinaInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.PropinaAnt), Convert.ToDecimal(Itemdoc.PropinaPagada)), NumDececimales)
                            Itemdoc.GranTotal = CStr(0)
                        End If

                        ListDoct.Add(Itemdoc)

                        ' Receiver addresses are kept for every invoice; they are checked only if
                        ' the payment is to be sent.
                        If Not String.IsNullOrEmpty(item.Receptor.Email) Then
                            lEmails.Add(item.Receptor.Email)
                        End If

                    Next

                    FrmCFDIPagos.OperacionListPropina = OperacionList
                    FrmCFDIPagos.SetDocuments(ListDoct)


                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)

                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If

                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then

                        If SplashScreenManager1.IsSplashFormVisible = False Then
                            SplashScreenManager1.ShowWaitForm()
                        End If

                        Dim lPagoList As New List(Of CLS_Pago)

                        lPagoList.Add(FrmCFDIPagos.Pago)
                        SplashScreenManager1.SetWaitFormDescription("Creando la operacion del Pago...")
                        If String.IsNullOrEmpty(OperacionList(0).ResidenciaFiscal) Then
                            OperacionList(0).ResidenciaFiscal = CStr(FrmCFDIPagos.ResidenciaFiscalButtonEdit.EditValue)
                        End If

                        If String.IsNullOrEmpty(OperacionList(0).NumRegIdTrib) Then
                            OperacionList(0).NumRegIdTrib = CStr(FrmCFDIPagos.NumRegIdTextEdit.EditValue)
                        End If

                        OperacionPago = DocumentBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")
                        If Not String.IsNullOrEmpty(lPagoList(0).TotalPropina) Then
                            OperacionPago.Propina = CDec(lPagoList(0).TotalPropina)
                        End If
                        If Not String.IsNullOrEmpty(lPagoList(0).GranTotalPago) Then
                            OperacionPago.GranTotal = CDec(lPagoList(0).GranTotalPago)
                        End If

                        Dim OperacionBal As New CLS_OperacionBAL
                        ' The operation is saved before stamping so its id is available; it is
                        ' saved again after stamping with the comprobante's operation id and book.
                        Dim idoper As Integer = OperacionBal.Save(OperacionPago)

                        OperacionPago.Id = idoper
                        SplashScreenManager1.SetWaitFormDescription("Timbrando el pago...")

                        Dim addendaPago As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionPago.Receptor.Rfc, OperacionPago.TipoComprobante.Id, OperacionPago.NumeroOrden)

                        Dim pago As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), addendaPago, Nothing)

                        '===========================================
                        'Generar la Poliza Contable 
                        '===========================================
                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then 'Normal'
                            SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                            ' Mode 0 posts with the invoices' client id, no table and
                            ' Date.MinValue; mode 2 uses GenerarPolizaPago_DorlaTix with the same
                            ' client id.
                            OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago(FrmCFDIPagos.Pago, False, lIDCliente, Nothing, Date.MinValue)
                        Else
                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                Case 1
                                Case 2
                                    SplashScreenManager1.SetWaitFormDescription("Generar la póliza contable...")
                                    OperacionPago.cxcFolioPoliza = DocumentBAL.GenerarPolizaPago_DorlaTix(FrmCFDIPagos.Pago, False, lIDCliente)
                            End Select
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Guardando el pago...")
                        FrmCFDIPagos.Pago.OperacionId = OperacionPago.Id
                        lPagoList(0).Id = DocumentBAL.Save(lPagoList)

                        OperacionPago.Id = pago.OperationId
                        OperacionPago.BookId = pago.OperationBookId
                        OperacionBal.Save(OperacionPago)

                        If pago IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(lPagoList(0).Id, pago.Id, pago.ComprobanteBookId, OperacionPago.Id)
                        End If
                        ' Same address check and semicolon join as GenerarPago; nothing is sent
                        ' when no address is valid.
                        If SeEnviaAlGenerar Then

                            Dim lstrEmail As String = ""
                            For Each itm As String In lEmails
                                If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(itm.Trim) Then
                                    lstrEmail += IIf(String.IsNullOrEmpty(lstrEmail), itm.Trim(), String.Format(";{0}", itm.Trim()))
                                End If
                            Next
                            If Not String.IsNullOrEmpty(lstrEmail) Then
                                DocumentBAL.EnvioCorreoPago(lPagoList(0).Id, lstrEmail, False, False, False, "", "")
                            End If
                        End If
                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If
            End Using

        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Re-stamp counterpart of TimbrarPago for the tip editor. Every row is installment 1, built
    ''' from the ledger balance, and PUE rows are paid in full. Unless clients pay by Depocitos, the
    ''' tip equals ExtraNumerico1, fully paid. After OK it reuses the folio and operation of payment
    ''' IDP, like TimbrarPago, and then calls ActualizarPagos for IDP.
    ''' </summary>
    Public Function TimbrarPagoOASIS(OperacionList As List(Of CLS_OperacionInfo), ByRef OperacionPago As CLS_OperacionInfo, IDP As Integer) As Boolean
        Try

            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If

            Using FrmCFDIPagos As New xFEC1120110

                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL

                If OperacionList.Count > 0 Then

                    If OperacionList.Contains(Nothing) Then
                        Throw New Exception("Se selecciono al menos un Pago.")
                    End If

                    Dim ListDoct As New List(Of CLS_DoctoRelacionado)
                    Dim totalImporte As Double = 0
                    Dim lRFC As String = OperacionList(0).Receptor.Rfc
                    Dim lIDCliente As Integer = OperacionList(0).IDCliente

                    'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                    Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                    Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                    FrmCFDIPagos.Monedas = _MonedaBinesList

                    For Each item As CLS_OperacionInfo In OperacionList

                        Dim Itemdoc As New CLS_DoctoRelacionado
                        Dim saldoInsoluto As Double = 0

                        If item.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                            Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                        Else
                            If item.Receptor Is Nothing OrElse item.Receptor.Rfc = "" OrElse item.Receptor.Rfc <> lRFC Then
                                Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                            End If
                            If String.IsNullOrEmpty(item.cxcFolioPoliza) Then
                                Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", item.Id))
                            End If
                        End If
                        Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                        Dim clienteInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                        If lIDCliente = 0 Then
                            clienteInfo = ClienteBAL.GetClient(lRFC)
                        Else
                            clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                        End If

                        If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                            Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                        Else
                            Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(item.BookId)

                            pol.ConnectionString = gSinfConnectionString

                            ' No earlier records are read here; the previous balance comes only
                            ' from the ledger, or from the invoice total when the ledger gives 0.
                            saldoInsoluto = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, item.FolioNumber))
                        End If

                        ' Only PESOS is normalised here; an empty currency reaches Decimales
                        ' unchanged.
                        If String.Compare(item.Moneda, "PESOS", True) = 0 Then item.Moneda = "MXN"
                        Dim NumDececimales As Integer = 2
                        NumDececimales = FrmCFDIPagos.Decimales(item.Moneda)
                        Itemdoc.Id = 0
                        Itemdoc.IdDocumento = item.UUID
                        Itemdoc.Serie = item.FolioSerie
                        Itemdoc.Folio = item.FolioNumber
                        Itemdoc.MonedaDR = item.Moneda
                        Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> item.Moneda, item.Paridad, ""))

                        Itemdoc.MetodoDePagoDR = item.MetodoPago
                        ' The installment is always 1 in this variant, whatever payments already
                        ' exist.
                        Itemdoc.NumParcialidad = 1
                        Itemdoc.ImpSaldoAnt = CStr(IIf(saldoInsoluto = 0.0, item.TotalImporte, saldoInsoluto))

                        ' Non-MXN with a positive Paridad is divided by the rate, then rounded.
                        ' Example: 18,500 at 18.5 gives 1000.00.
                        Itemdoc.ImpSaldoAnt = Math.Round(IIf(String.Compare(item.Moneda, "MXN", True) <> 0 AndAlso item.Paridad > 0, Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), item.Paridad), Convert.ToDecimal(Itemdoc.ImpSaldoAnt)), NumDececimales)
                        Itemdoc.ImpPagado = CStr(IIf(item.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                        Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), NumDececimales)

                        ' Unless TipoPagoClientes is Depocitos, the tip is ExtraNumerico1, paid in
                        ' full with nothing left, and GranTotal adds it to the amount paid.
                        ' Example: a tip of 50 with 1000.00 paid gives 1050. With Depocitos the
                        ' tip fields stay unset.
                        If gGeneralConfig.TipoPagoClientes <> CLS_ClienteTipoPago.Depocitos Then
                            Itemdoc.PropinaAnt = CStr(item.ExtraNumerico1)
                            Itemdoc.PropinaPagada = CStr(item.ExtraNumerico1)
                            Itemdoc.PropinaInsoluto = CStr(0)
                            Itemdoc.GranTotal = CStr(CDbl(item.ExtraNumerico1) + CDbl(Itemdoc.ImpPagado))
                        End If
                        ListDoct.Add(Itemdoc)
                    Next

                    FrmCFDIPagos.SetDocuments(ListDoct)

                    FrmCFDIPagos.Pago.Id = 0
                    FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                    FrmCFDIPagos.Pago.FormaDePagoP = OperacionList(0).FormaPago
                    FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                    FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                    FrmCFDIPagos.Pago.NumOperacion = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                    FrmCFDIPagos.Pago.CtaOrdenante = ""
                    FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                    FrmCFDIPagos.Pago.TipoCadPago = ""
                    FrmCFDIPagos.Pago.CertPago = ""
                    FrmCFDIPagos.Pago.CadPago = ""

                    FrmCFDIPagos.Pago.SelloPago = ""
                    FrmCFDIPagos.Pago.RFC = lRFC

                    'getSetCuenta
                    Dim Cuenta As String
                    ' The account is taken from payment IDP and locked, as are the ImpPagado
                    ' column and, under the same condition as above, the PropinaPagada column.
                    Cuenta = DocumentBAL.CuentaPago(IDP)
                    FrmCFDIPagos.CuentaPagoButtonEdit.Text = Cuenta.ToString
                    FrmCFDIPagos.CuentaPagoButtonEdit.Enabled = False
                    FrmCFDIPagos.DocumentosGridView.Columns("ImpPagado").OptionsColumn.AllowEdit = False
                    FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                    ' Locking PropinaPagada keeps the fixed tip computed above from being edited.
                    If gGeneralConfig.TipoPagoClientes <> CLS_ClienteTipoPago.Depocitos Then
                        FrmCFDIPagos.DocumentosGridView.Columns("PropinaPagada").OptionsColumn.AllowEdit = False
                    End If
                    If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then

                        Dim lPagoList As New List(Of CLS_Pago)
                        lPagoList.Add(FrmCFDIPagos.Pago)
                        ' Built from the first invoice's data with no related UUID text; the
                        ' client id is copied only when it is non-zero.
                        OperacionPago = DocumentBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, "")
                        If lIDCliente > 0 Then
                            OperacionPago.IDCliente = lIDCliente
                        End If

                        Dim recepcionBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                        Dim pagoGeneral As CLS_Pago
                        ' As in TimbrarPago, payment IDP supplies the comprobante whose folio
                        ' number, series and operation id the new stamp reuses.
                        pagoGeneral = recepcionBAL.GetComplementoByNumDoc(IDP)
                        Dim Comprabal As New BusinessLayer.CLS_ComprobanteBAL
                        Dim compBusinessCheck As New CLS_ComprobanteInfo
                        compBusinessCheck.Id = pagoGeneral.ComprobanteId
                        compBusinessCheck.ComprobanteBookId = pagoGeneral.ComprobanteBookId
                        compBusinessCheck = Comprabal.GetComprobante(compBusinessCheck)
                        OperacionPago.FolioNumber = compBusinessCheck.FolioNumber


                        Dim _ComprobanteDAO As New CLS_OperacionDAO
                        Dim OperacionBusiness = New BusinessLayer.CLS_SerieBAL
                        Dim seriesItems As CLS_SerieInfo = OperacionBusiness.GetSeriesBySerie(compBusinessCheck.FolioSeries)
                        Dim OperInfocheck As CLS_OperacionInfo = _ComprobanteDAO.GetOperacionBySerieFolioOper(seriesItems, OperacionPago)
                        OperacionPago.Id = OperInfocheck.Id

                        ' Stamps, tags the comprobante with the series' OperationType and saves
                        ' it, then relinks IDP. ActualizarPagos then receives the edited payment
                        ' for IDP.
                        Dim lCfdIngresos2 As CLS_ComprobanteInfo = DocumentBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, DocumentBAL.ConvertPagotoCFDPago(lPagoList), Nothing, Nothing)
                        lCfdIngresos2.OperationType = CType(seriesItems.OperationType, Integer)
                        Comprabal.Save(lCfdIngresos2, Nothing)
                        If lCfdIngresos2 IsNot Nothing Then
                            DocumentBAL.UpdatePagoGen(IDP, lCfdIngresos2.Id, lCfdIngresos2.ComprobanteBookId, OperacionPago.Id)
                            DocumentBAL.ActualizarPagos(IDP, lPagoList)
                        End If

                        Return True
                    End If
                Else
                    Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                End If

            End Using
        Catch ex As Exception
            ' Errors are shown with a GenerarPago prefix, and the function returns False.
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)))
        End Try
    End Function


    ''' <summary>
    ''' Prepares and edits a payment without stamping it. Rows come from the invoices, from an
    ''' already selected payment (PagoSeleccionado) or, for a batch, continue from earlier payments
    ''' in PagosList. On OK the edited Pago is returned, Extras receives the residence and tax id
    ''' joined by a comma, and PM_SucursalInfo receives the chosen branch. Cancel, error or an empty
    ''' invoice list return Nothing.
    ''' </summary>
    Public Function GenerarPagoMulti(OperacionList As List(Of CLS_OperacionInfo), PagoSeleccionado As CLS_Pago, PagosList As List(Of CLS_Pago), ByRef Extras As String, Optional Compensacion As String = "", Optional ExpedPorSucursal As Boolean = False, Optional ByRef PM_SucursalInfo As CLS_SurcursalInfo = Nothing) As CLS_Pago
        Try
            SetProgramMessage("Validando que tenga instalado y configurado un sistema Sinf...")

            If gGeneralConfig Is Nothing Then
                Dim GeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            End If

            Dim listDocRel As New List(Of CLS_DoctoRelacionado)
            Dim ImpSaldoAntList As New List(Of String)

            SetProgramMessage("Abriendo la edición del pago...")
            If SplashScreenManager1.IsSplashFormVisible = False Then
                SplashScreenManager1.ShowWaitForm()
            End If

            SplashScreenManager1.SetWaitFormDescription("Abriendo la edición del pago...")

            Using FrmCFDIPagos As New xFEC1120010
                Dim DocumentBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                Dim sucursalBAL As New BusinessLayer.CLS_SucursalBAL
                Dim sucursalList As New List(Of CLS_SurcursalInfo)

                Dim imppagado As Double = 0
                If OperacionList IsNot Nothing AndAlso OperacionList.Count > 0 Then
                    If OperacionList.Count > 0 Then
                        ' Starts at 2 and is updated from the form's currency decimals for each
                        ' invoice and each copied row.
                        Dim nuevoNormal_importeDecimales As Integer = 2
                        If OperacionList.Contains(Nothing) Then
                            Throw New Exception("Se selecciono al menos un Pago.")
                        End If

                        Dim totalImporte As Double = 0
                        Dim lRFC As String = OperacionList(0).Receptor.Rfc
                        Dim lIDCliente As Integer = OperacionList(0).IDCliente


                        'indicacion de frm al usuario para los digitos de monedas segun catalogo sat
                        Dim _CFDIMonedaBAL As New Business.CLS_CFDIMonedaBAL
                        Dim _MonedaBinesList As List(Of CLS_CFDIMoneda) = _CFDIMonedaBAL.GetMonedas()
                        FrmCFDIPagos.Monedas = _MonedaBinesList




                        For Each OperacionItem As CLS_OperacionInfo In OperacionList
                            Dim Itemdoc As New CLS_DoctoRelacionado
                            Dim contparcialidades As Integer = 0
                            Dim saldoInsoluto As Double = 0
                            Dim montoPagadoMo As Double = 0
                            Dim ComprobanteBusiness As New BusinessLayer.CLS_ComprobanteBAL
                            Dim monto As Double = 0
                            If OperacionItem.TipoComprobante.TipoCfd <> TypeCFD.Ingreso Then
                                Throw New Exception("Se selecciono al menos una factura que no es ingreso")
                            Else
                                If OperacionItem.Receptor Is Nothing OrElse OperacionItem.Receptor.Rfc = "" OrElse OperacionItem.Receptor.Rfc <> lRFC Then
                                    Throw New Exception("Se selecciono al menos una factura con diferente RFC")
                                End If
                                If String.IsNullOrEmpty(OperacionItem.cxcFolioPoliza) Then
                                    Throw New Exception(String.Format("Seleccionó la prefactura [{0}] la cual no está contabilizada. Favor de contabilizar primero la factura.", OperacionItem.Id))
                                End If
                                ' Installments are counted as in GenerarPago, over earlier
                                ' payments with a stamped, non-cancelled comprobante.
                                Dim listdocrelaucuidbasica As List(Of CLS_DoctoRelacionado) = DocumentBAL.GetDocumentsByUUID(OperacionItem.UUID)
                                If listdocrelaucuidbasica.Count > 0 Then
                                    Dim pagogeneral1 As CLS_Pago
                                    Dim ContParPagadas As Integer = 0
                                    For Each reg As CLS_DoctoRelacionado In listdocrelaucuidbasica
                                        pagogeneral1 = DocumentBAL.GetComplementoByNumDoc(reg.OperacionId)
                                        If pagogeneral1 IsNot Nothing AndAlso pagogeneral1.ComprobanteId > 0 AndAlso pagogeneral1.ComprobanteBookId > 0 Then
                                            Dim compBusinessCheck As CLS_ComprobanteInfo = ComprobanteBusiness.GetComprobanteByBookIdNum_Doc(pagogeneral1.ComprobanteId, pagogeneral1.ComprobanteBookId)
                                            If Not compBusinessCheck.IsCancelled Then
                                                ContParPagadas = ContParPagadas + 1
                                            End If
                                        End If
                                    Next
                                    contparcialidades = ContParPagadas + 1
                                    saldoInsoluto = listdocrelaucuidbasica.Last.ImpSaldoInsoluto
                                    montoPagadoMo = IIf(listdocrelaucuidbasica.Last.ImpPagado > listdocrelaucuidbasica.Last.ImpSaldoInsoluto, listdocrelaucuidbasica.Last.ImpSaldoInsoluto, listdocrelaucuidbasica.Last.ImpPagado)
                                End If

                            End If

                            Dim ClienteBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                            Dim clienteInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            If lIDCliente = 0 Then
                                clienteInfo = ClienteBAL.GetClient(lRFC)
                            Else
                                clienteInfo = ClienteBAL.GetClient(lRFC, lIDCliente)
                            End If
                            If clienteInfo Is Nothing OrElse String.IsNullOrEmpty(clienteInfo.CveCtaContable) Then
                                Throw New Exception(String.Format("El cliente con rfc [{0}] no tiene configurada una cuenta contable.", lRFC))
                            Else
                                Dim pol As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(OperacionItem.BookId)

                                pol.ConnectionString = gSinfConnectionString

                                ' The ledger balance replaces the last record's remaining balance;
                                ' 0 falls back to the invoice total below.
                                saldoInsoluto = CDbl(pol.GetSaldoFactura(clienteInfo.CveCtaContable, OperacionItem.FolioNumber))
                            End If

                            totalImporte += IIf(montoPagadoMo > 0, montoPagadoMo, OperacionItem.TotalImporte)
                            If String.Compare(OperacionItem.Moneda, "PESOS", True) = 0 OrElse String.IsNullOrEmpty(OperacionItem.Moneda) Then OperacionItem.Moneda = "MXN"
                            nuevoNormal_importeDecimales = FrmCFDIPagos.Decimales(OperacionItem.Moneda)

                            ' With a selected payment, an invoice becomes a new row only when its
                            ' UUID is not already among that payment's documents; the existing
                            ' documents are appended after this loop. Example: a selected payment
                            ' with A and B, plus invoices A and C, gives rows C, A, B.
                            If PagoSeleccionado IsNot Nothing Then
                                Dim NuevaFactura As Boolean = True
                                ' NuevaFactura ends True only when no document of the selected
                                ' payment has this UUID. An empty Documentos list leaves it
                                ' True.
                                For Each docrel As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                    If docrel.IdDocumento <> OperacionItem.UUID Then
                                        NuevaFactura = True
                                    Else
                                        NuevaFactura = False
                                        Exit For
                                    End If
                                Next
                                If NuevaFactura Then
                                    Itemdoc.Id = 0
                                    Itemdoc.IdDocumento = OperacionItem.UUID
                                    Itemdoc.Serie = OperacionItem.FolioSerie
                                    Itemdoc.Folio = OperacionItem.FolioNumber
                                    Itemdoc.MonedaDR = OperacionItem.Moneda
                                    Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> OperacionItem.Moneda, OperacionItem.Paridad, ""))
                                    Itemdoc.TipoCambioFactura = OperacionItem.Paridad
                                    Itemdoc.MetodoDePagoDR = OperacionItem.MetodoPago
                                    Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(OperacionItem.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))
                                    Itemdoc.ImpSaldoAnt = CStr(IIf(saldoInsoluto = 0.0, OperacionItem.TotalImporte, saldoInsoluto))
                                    If String.Compare(OperacionItem.Moneda, "MXN", True) <> 0 AndAlso OperacionItem.Paridad > 0 Then
                                        Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), OperacionItem.Paridad), nuevoNormal_importeDecimales))
                                    Else
                                        Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), nuevoNormal_importeDecimales))
                                    End If
                                    Itemdoc.ImpPagado = CStr(IIf(OperacionItem.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                                    Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), nuevoNormal_importeDecimales)
                                    listDocRel.Add(Itemdoc)
                                    If Not String.IsNullOrEmpty(Itemdoc.ImpSaldoAnt) Then ImpSaldoAntList.Add(Itemdoc.ImpSaldoAnt)
                                End If
                            Else
                                Itemdoc.Id = 0
                                Itemdoc.IdDocumento = OperacionItem.UUID
                                Itemdoc.Serie = OperacionItem.FolioSerie
                                Itemdoc.Folio = OperacionItem.FolioNumber
                                Itemdoc.MonedaDR = OperacionItem.Moneda
                                Itemdoc.TipoCambioDR = CStr(IIf(OperacionList(0).Moneda <> OperacionItem.Moneda, OperacionItem.Paridad, ""))
                                Itemdoc.TipoCambioFactura = OperacionItem.Paridad
                                Itemdoc.MetodoDePagoDR = OperacionItem.MetodoPago
                                Itemdoc.NumParcialidad = CStr(IIf(contparcialidades = 0, IIf(OperacionItem.MetodoPago <> "PUE", "1", ""), contparcialidades.ToString))

                                Itemdoc.ImpSaldoAnt = CStr(IIf(saldoInsoluto = 0.0, OperacionItem.TotalImporte, saldoInsoluto))
                                If String.Compare(OperacionItem.Moneda, "MXN", True) <> 0 AndAlso OperacionItem.Paridad > 0 Then
                                    ' A foreign balance with a positive Paridad is divided by the
                                    ' rate and rounded; MXN is only rounded. PUE rows are then
                                    ' paid in full, and others start at 0.
                                    Itemdoc.ImpSaldoAnt = CStr(Math.Round(Decimal.Divide(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), OperacionItem.Paridad), nuevoNormal_importeDecimales))
                                Else
                                    Itemdoc.ImpSaldoAnt = CStr(Math.Round(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), nuevoNormal_importeDecimales))
                                End If

                                Itemdoc.ImpPagado = CStr(IIf(OperacionItem.MetodoPago <> "PUE", "0", Itemdoc.ImpSaldoAnt))
                                Itemdoc.ImpSaldoInsoluto = Math.Round(Decimal.Subtract(Convert.ToDecimal(Itemdoc.ImpSaldoAnt), Convert.ToDecimal(Itemdoc.ImpPagado)), nuevoNormal_importeDecimales)
                                listDocRel.Add(Itemdoc)
                                If Not String.IsNullOrEmpty(Itemdoc.ImpSaldoAnt) Then ImpSaldoAntList.Add(Itemdoc.ImpSaldoAnt)
                            End If
                        Next

                        If PagoSeleccionado IsNot Nothing Then
                            If PagoSeleccionado.Documentos.Count > 0 Then
                                ' Rows of the selected payment are copied field by field with Id
                                ' 0, keeping their installment and amounts exactly as stored.
                                For Each itmpg As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                    Dim Itemdoc As New CLS_DoctoRelacionado
                                    nuevoNormal_importeDecimales = FrmCFDIPagos.Decimales(itmpg.MonedaDR)
                                    Itemdoc.Id = 0
                                    Itemdoc.IdDocumento = itmpg.IdDocumento
                                    Itemdoc.Serie = itmpg.Serie
                                    Itemdoc.Folio = itmpg.Folio
                                    Itemdoc.MonedaDR = itmpg.MonedaDR
                                    Itemdoc.TipoCambioDR = itmpg.TipoCambioDR
                                    Itemdoc.TipoCambioFactura = itmpg.TipoCambioFactura
                                    Itemdoc.MetodoDePagoDR = itmpg.MetodoDePagoDR
                                    Itemdoc.NumParcialidad = itmpg.NumParcialidad
                                    Itemdoc.ImpSaldoAnt = itmpg.ImpSaldoAnt
                                    Itemdoc.ImpPagado = itmpg.ImpPagado
                                    Itemdoc.ImpSaldoInsoluto = itmpg.ImpSaldoInsoluto
                                    listDocRel.Add(Itemdoc)
                                    If Not String.IsNullOrEmpty(Itemdoc.ImpSaldoAnt) Then ImpSaldoAntList.Add(Itemdoc.ImpSaldoAnt)
                                Next
                            End If
                        Else
                            'se agrego el 22/10/2018 para pagos multiples
                            If PagosList IsNot Nothing AndAlso PagosList.Count > 0 Then

                                ' For a batch, each new row whose UUID appears in an earlier
                                ' payment of PagosList continues from it: the installment goes up
                                ' by one, the previous and remaining balances take that payment's
                                ' remaining balance, and paid becomes 0. Later matches overwrite
                                ' earlier ones. Example: an earlier row with installment 2 and 300
                                ' remaining gives installment 3, previous 300, paid 0, remaining
                                ' 300.
                                For Each docrel As CLS_DoctoRelacionado In listDocRel
                                    For Each pago As CLS_Pago In PagosList
                                        For Each docrelexis As CLS_DoctoRelacionado In pago.Documentos
                                            If docrel.IdDocumento = docrelexis.IdDocumento Then
                                                docrel.NumParcialidad = docrelexis.NumParcialidad + 1
                                                docrel.ImpSaldoAnt = docrelexis.ImpSaldoInsoluto
                                                docrel.ImpPagado = 0
                                                docrel.ImpSaldoInsoluto = docrelexis.ImpSaldoInsoluto
                                            End If
                                        Next
                                    Next
                                Next
                            End If
                        End If
                        FrmCFDIPagos.OperacionListPropina = OperacionList
                        FrmCFDIPagos.SetDocuments(listDocRel)

                        FrmCFDIPagos.Pago.Id = 0
                        FrmCFDIPagos.Pago.FechaPago = Date.Now().ToString("yyyy-MM-ddTHH:mm:ss")
                        ' The form of payment is the selected payment's; without one, Compensacion
                        ' when given, otherwise the first invoice's.
                        FrmCFDIPagos.Pago.FormaDePagoP = If(PagoSeleccionado Is Nothing, If(String.IsNullOrEmpty(Compensacion), OperacionList(0).FormaPago, Compensacion), PagoSeleccionado.FormaDePagoP)
                        FrmCFDIPagos.Pago.MonedaP = OperacionList(0).Moneda
                        FrmCFDIPagos.Pago.TipoCambioP = CStr(IIf(OperacionList(0).Moneda = "MXN", "", OperacionList(0).Paridad))
                        FrmCFDIPagos.Pago.NumOperacion = ""
                        FrmCFDIPagos.Pago.RfcEmisorCtaOrd = ""
                        FrmCFDIPagos.Pago.CtaOrdenante = ""
                        FrmCFDIPagos.Pago.RfcEmisorCtaBen = ""
                        FrmCFDIPagos.Pago.TipoCadPago = ""
                        FrmCFDIPagos.Pago.CertPago = ""
                        FrmCFDIPagos.Pago.CadPago = ""

                        FrmCFDIPagos.Pago.SelloPago = ""
                        FrmCFDIPagos.Pago.RFC = lRFC
                        FrmCFDIPagos.RazonSocialTextEdit.Text = OperacionList(0).Receptor.RazonSocial
                        ' With ExpedPorSucursal, the branch fields come from PM_SucursalInfo when
                        ' it is passed, otherwise from the first invoice's issuing branch. An
                        ' issuing-branch id of 0 gives an empty SucursalIDAux.
                        If ExpedPorSucursal Then
                            If PM_SucursalInfo IsNot Nothing Then
                                FrmCFDIPagos.CodigoPostalSucursal = PM_SucursalInfo.CodigoPostal
                                FrmCFDIPagos.NombreSucursal = PM_SucursalInfo.Nombre
                                FrmCFDIPagos.SucursalIDAux = PM_SucursalInfo.Id
                            Else
                                FrmCFDIPagos.CodigoPostalSucursal = OperacionList(0).ExpedidoEn.CodigoPostal
                                FrmCFDIPagos.NombreSucursal = OperacionList(0).ExpedidoEn.Nombre
                                FrmCFDIPagos.SucursalIDAux = IIf(OperacionList(0).ExpedidoEn.Id > 0, OperacionList(0).ExpedidoEn.Id.ToString().Trim(), "")
                            End If
                        End If
                        FrmCFDIPagos.CuentaPagoButtonEdit.Text = If(Not IsDBNull(gGeneralConfig), gGeneralConfig.CuentaPagoDefault, String.Empty)
                        FrmCFDIPagos.ImpSaldoAntList = ImpSaldoAntList
                        ' No CloseWaitForm precedes ShowDialog in this variant; the manager is
                        ' handed to the editor as SplashScreenManager3 instead.
                        FrmCFDIPagos.SplashScreenManager3 = Me.SplashScreenManager1

                        If FrmCFDIPagos.ShowDialog() = DialogResult.OK Then
                            ' After OK, the wait form is shown if it is not visible and is still
                            ' open when the method returns.
                            If SplashScreenManager1.IsSplashFormVisible = False Then
                                SplashScreenManager1.ShowWaitForm()
                            End If

                            Dim sucursalInfo_Cfd As New CLS_SurcursalInfo
                            sucursalInfo_Cfd = FrmCFDIPagos.S_SucursalInfo
                            ' Extras is the residence text, a comma, then the tax registration id
                            ' text. Example: "USA,123", or just "," when both are blank.
                            Extras = FrmCFDIPagos.ResidenciaFiscalButtonEdit.Text & "," & FrmCFDIPagos.NumRegIdTextEdit.Text
                            ' The branch chosen in the editor replaces the caller's
                            ' PM_SucursalInfo through the ByRef parameter.
                            PM_SucursalInfo = sucursalInfo_Cfd
                            SetProgramMessage("")
                            Return FrmCFDIPagos.Pago
                        Else
                            SetProgramMessage("")
                            Return Nothing
                        End If


                    Else
                        Throw New Exception("Se debe seleccionar al menos una factura a pagar")
                    End If
                Else
                    'para cuando se abre la factura desde la bandeja y se abre para que revise 
                    If PagoSeleccionado IsNot Nothing Then
                        If PagoSeleccionado.Documentos.Count > 0 Then
                            For Each itmpg As CLS_DoctoRelacionado In PagoSeleccionado.Documentos
                                Dim Itemdoc As New CLS_DoctoRelacionado
                                Dim nvoNormal_importeDecimales As Integer = 2
                                Itemdoc.Id = 0
                                Itemdoc.IdDocumento = itmpg.IdDocumento
                                Itemdoc.Serie = itmpg.Serie
                                Itemdoc.Folio = itmpg.Folio
                                Itemdoc.MonedaDR = itmpg.MonedaDR
                                Itemdoc.TipoCambioDR = itmpg.TipoCambioDR
                                Itemdoc.TipoCambioFactura = itmpg.TipoCambioFactura
                                Itemdoc.MetodoDePagoDR = itmpg.MetodoDePagoDR
                                Itemdoc.NumParcialidad = itmpg.NumParcialidad

                                Itemdoc.ImpSaldoAnt = itmpg.ImpSaldoAnt
                                Itemdoc.ImpPagado = itmpg.ImpPagado
                                Itemdoc.ImpSaldoInsoluto = itmpg.ImpSaldoInsoluto
                                listDocRel.Add(Itemdoc)
                                If Not String.IsNullOrEmpty(Itemdoc.ImpSaldoAnt) Then ImpSaldoAntList.Add(Itemdoc.ImpSaldoAnt)
                            Next
                        End If
                    Else
                        'se agrego el 22/10/2018 para pagos multiples
                        If PagosList IsNot Nothing AndAlso PagosList.Count > 0 Then
                            For Each docrel As CLS_DoctoRelacionado In listDocRel
                                For Each pago As CLS_Pago In PagosList
                                    For Each docrelexis As CLS_DoctoRelacionado In pago.Documentos
                                        If docrel.IdDocumento = docrelexis.IdDocumento Then
                                            docrel.NumParcialidad = docrelexis.NumParcialidad + 1
                                            docrel.ImpSaldoAnt = docrelexis.ImpSaldoInsoluto
                                            docrel.ImpPagado = 0
                                            docrel.ImpSaldoInsoluto = docrelexis.ImpSaldoInsoluto
                                        End If
                                    Next
                                Next
                            Next
                        End If
                    End If
                End If

            End Using
        Catch ex As Exception
            If SplashScreenManager1 IsNot Nothing AndAlso SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
            MessageBox.Show((String.Format("GenerarPago: {0}", ex.Message)), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
        ' Reached after an error, or when OperacionList is Nothing or empty; in both cases the
        ' caller gets Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Replaces TableAux with an empty table of four string columns, in the same order as
    ''' AddFactAux's values. Any error is swallowed.
    ''' </summary>
    Public Sub createTableAuxPago()
        Try
            TableAux = New DataTable("TableAux")
            TableAux.Columns.Add("Folio", GetType(System.String))
            TableAux.Columns.Add("Serie", GetType(System.String))
            TableAux.Columns.Add("OperBookId", GetType(System.String))
            TableAux.Columns.Add("OperId", GetType(System.String))

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends one row with folio, series, book id and operation id in column order. Any error,
    ''' including TableAux not yet being created, is swallowed, and the row is skipped.
    ''' </summary>
    Public Sub AddFactAux(Oper As CLS_OperacionInfo)
        Try
            TableAux.Rows.Add(Oper.FolioNumber, Oper.FolioSerie, Oper.BookId, Oper.Id)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the license serial equals one fixed value or ProjectCode equals one fixed
    ''' number. On an exception it shows the message and, with no Return in that path, yields False.
    ''' </summary>
    Private Function ProcesoPagosAldevia() As Boolean
        Try
            Dim lLicenseCode As String = LicenseCode
            Dim lLicenseSerial As String = LicenseSerial
            If lLicenseSerial = "COPA-RMEX-0000-0001" Or ProjectCode = 94646 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("ProcesoPagosAldevia: " & ex.Message)
        End Try
    End Function
End Class
