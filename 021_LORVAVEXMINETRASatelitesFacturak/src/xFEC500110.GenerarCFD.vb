' Turns the pre-invoices checked in the grid into CFD/CFDI documents, one row at a time, from a
' single ribbon click. Each row goes through these steps in order: load its series and operation,
' check the customer and products against the general configuration, optionally ask about a PUE
' payment, and create the CFD through the operation BAL. A generated row is then marked, posted to
' accounts receivable when automatic posting applies, and printed or e-mailed. The method shares
' one invoice date, the progress control and the SeGenero/AntesdelMesProceso flags across the
' whole batch. It ends by clearing the selection, reloading the grid and showing a summary. Three
' smaller handlers export the grid to Excel, preview it for printing and open its find panel.
Imports DevExpress.Office.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit.Model
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports LORVAVEX.PROCNASA.GLOBAL.SEGURIDAD
Imports LORVAVEX.MINETRA.NetUtils
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Row checks that fail jump to the Siguiente label at the bottom of the loop, so that row is
    ''' left without a CFD and the next one is tried. An Exit Sub or an exception instead ends the
    ''' whole batch. In both cases the Finally block still hides the progress control and clears the
    ''' selection.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick

        Dim intDocNumber As Integer
        Dim strSerie As String
        Dim oOperacionBAL As BusinessLayer.CLS_OperacionBAL
        Dim oSerie As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim oTipoComprobanteBAL As CLS_TipoComprobanteBAL
        Dim oOperacionInfo As CLS_OperacionInfo
        Dim oSerieInfo As CLS_SerieInfo
        Dim oTipoCFD As CLS_TipoComprobanteInfo

        Dim dtmInvoiceDate As Date
        Dim oResultado As DialogResult
        Dim oCliente As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
        Dim ClienteInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
        Dim odtProductos As DataTable
        Dim strProducto As String = ""
        ' Holds whether the current row may be generated. It is reset to True at the top of every
        ' iteration, so by the time the summary runs it reflects only the last row processed.
        Dim SeGenero As Boolean = True
        ' Stays True once any row has an invoice date before the process month. It only changes
        ' the summary text shown after the loop.
        Dim AntesdelMesProceso As Boolean = False
        Dim oProductoInfo As New CLS_ProductoInfo
        Dim oProductoBAL As New CLS_ProductoBAL

        Try

            ' The selection helper must exist and hold at least one checked row, otherwise the
            ' user is only asked to select documents.
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                oOperacionBAL = New BusinessLayer.CLS_OperacionBAL
                oSerie = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                oTipoComprobanteBAL = New CLS_TipoComprobanteBAL
                ' The general Facturak configuration is read once per click. Every version,
                ' posting and print/send decision below depends on it.
                Dim oGeneral As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion

                ' The date dialog is shown only when the configuration asks for it. Its
                ' SelectedDate is read whatever button closed it, but the row loop runs only when
                ' the dialog result is OK.
                If oGeneral IsNot Nothing AndAlso oGeneral.MostrarFhaGenerarCFD = True Then
                    dtmInvoiceDate = Date.Now
                    Using sd As New xFEC520010

                        oResultado = sd.ShowDialog(Me)
                        dtmInvoiceDate = sd.SelectedDate
                    End Using
                Else
                    oResultado = System.Windows.Forms.DialogResult.OK
                    dtmInvoiceDate = Date.Now
                End If

                ' With no configuration the method throws, and the outer handler shows the
                ' message. No row is touched.
                If Not oGeneral Is Nothing Then
                    GetSinfConnectionString()
                Else
                    Throw New Exception("No fue posible cargar la configuración general de facturak.")
                End If

                If oResultado = System.Windows.Forms.DialogResult.OK Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' The maximum is the selected count. Rows that jump to Siguiente or hit the
                    ' OmitirFactura branch never call PerformStep, so the bar may stop short of
                    ' full.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    Application.DoEvents()
                    Call cargaVariableGlobales()

                    ' Rows are read by selection index, and the index also targets the grid row
                    ' that later gets the IsGenerated mark.
                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        SeGenero = True
                        ' The document number and series come from the num_doc and serie columns
                        ' of the selected DataRowView. The series then decides the operation type
                        ' and which book the operation is loaded from.
                        intDocNumber = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("num_doc")
                        strSerie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("serie")
                        oSerieInfo = oSerie.GetSeriesBySerie(strSerie)

                        ' A series flagged OmitirFactura only shows a message. Control then falls
                        ' through to Siguiente with the row unchanged.
                        If oSerieInfo.OmitirFactura = True Then

                            MessageBox.Show("Esta serie no está configurada para generar facturas.")

                        Else
                            oTipoCFD = oTipoComprobanteBAL.GetTipoComprobante(oSerieInfo.OperationType)

                            ' The operation is loaded from the series and document number. Its
                            ' stored dates are then replaced by the single batch date, and its
                            ' voucher type by the one mapped to the series operation type.
                            oOperacionInfo = oOperacionBAL.GetOperacion(oSerieInfo, intDocNumber)
                            oOperacionInfo.InvoiceDate = dtmInvoiceDate
                            oOperacionInfo.FechaFactura = dtmInvoiceDate
                            oOperacionInfo.TipoComprobante = oTipoCFD

                            ' Rows dated before the first day of the process period are skipped.
                            ' For example, with AnioProceso 2024 and MesProceso 5, any invoice
                            ' dated before 1 May 2024 is skipped and AntesdelMesProceso is set.
                            If oOperacionInfo.InvoiceDate < New Date(AnioProceso, MesProceso, 1) Then
                                AntesdelMesProceso = True
                                GoTo Siguiente
                            End If

                            ' An operation without a customer id is matched by RFC alone.
                            ' Otherwise the RFC and the id are used together.
                            If oOperacionInfo.IDCliente = 0 Then
                                ClienteInfo = oCliente.GetClient(oOperacionInfo.Receptor.Rfc)
                            Else
                                ClienteInfo = oCliente.GetClient(oOperacionInfo.Receptor.Rfc, oOperacionInfo.IDCliente)
                            End If

                            ' Only CFDI 4.0 requires the receiver's tax regime. When it is present
                            ' it is copied onto the operation's receiver before the CFD is built.
                            If String.IsNullOrEmpty(ClienteInfo.RegimenFiscalReceptor) AndAlso oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                MessageBox.Show("El Cliente " & ClienteInfo.RFC & " no tiene configurado el Régimen fiscal. Prefactura: " & strSerie & intDocNumber, "Clientes", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                GoTo Siguiente
                            Else
                                oOperacionInfo.Receptor.RegimenFiscalReceptor = ClienteInfo.RegimenFiscalReceptor
                            End If


                            If oOperacionInfo.Detalle.Count > 0 Then

                                ' Posting starts from the configuration's automatic-posting
                                ' setting and may be narrowed below by the payment-method filter.
                                Dim bContabilizaFactura As Boolean = oGeneral.CxCContabilizaAutomatica

                                ' Document 1 of the eConfigGral book supplies the header row that
                                ' holds the filter flag and filter key used below.
                                Dim oDocument = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                                oDocument.SetNumDocto(1)

                                ' The filter flag is compared with "S" case-insensitively, so "s"
                                ' also turns the filter on.
                                If String.Compare(oDocument.dtEnc.Rows(0).Item("FiltraFacturasAPolizas"), "S", True) = 0 Then

                                    ' String.Compare returns 0 on a match, and CInt(True) is -1.
                                    ' If automatic posting is on and the payment method equals the
                                    ' filter key, the result is 0 And -1 = 0, so posting is off.
                                    ' If they differ, for example 1 And -1 = 1, posting stays on.
                                    ' If automatic posting is off, CInt gives 0 and the result is
                                    ' always False.
                                    bContabilizaFactura = (String.Compare(oDocument.dtEnc.Rows(0).Item("CveFiltroFacturasAPolizas"), oOperacionInfo.MetodoPago, False) And CInt(oGeneral.CxCContabilizaAutomatica)) <> 0

                                End If

                                ' Process 0 checks accounts in the general catalogs. Other process
                                ' ids skip both checks here.
                                If oGeneral.idCxCProcesoDeContabilizacion = 0 Then
                                    ' A customer without an account key blocks the row only when
                                    ' the invoice will actually be posted.
                                    If String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso (oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then

                                        If bContabilizaFactura Then

                                            MessageBox.Show("El Cliente " & ClienteInfo.RFC & " no Tiene una CveCtaContable. Prefactura: " & strSerie & intDocNumber, "Clientes",
                                                                            MessageBoxButtons.OK)
                                            GoTo Siguiente
                                        End If
                                    End If

                                    If oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                                        If bContabilizaFactura Then

                                            ' The BAL returns the products that lack an account
                                            ' key. Each detail line's Identificacion is then
                                            ' looked up in that table by its Clave column.
                                            odtProductos = oProductoBAL.cxc_ObtenProductosSinCuenta()
                                            'Revisar que los Productos en CFDDetalle tengan cta. Contable
                                            For DetCFD As Integer = 0 To oOperacionInfo.Detalle.Count - 1

                                                ' The key is placed inside single quotes in the
                                                ' DataTable.Select filter.
                                                Dim dr As DataRow() = odtProductos.Select("Clave='" & oOperacionInfo.Detalle.Item(DetCFD).Identificacion.ToString & "'")

                                                If Not IsNothing(dr) AndAlso dr.Length > 0 Then
                                                    strProducto = oOperacionInfo.Detalle.Item(DetCFD).Identificacion.ToString
                                                    ' A product without an account does not jump away.
                                                    ' Every missing product is reported, and the cleared
                                                    ' SeGenero later keeps the CFD from being created
                                                    ' for this row.
                                                    SeGenero = False
                                                    MessageBox.Show("El Producto " & strProducto & vbNewLine & " no tiene Configurado una CveCtaContable. Pre-Factura: " & strSerie & intDocNumber, "Productos", MessageBoxButtons.OK)
                                                End If

                                            Next
                                        End If
                                    End If
                                End If


                                ' The GrupoDorlaTix process replaces ClienteInfo with its own
                                ' record, looked up by RFC and trade name. A customer missing
                                ' from that catalog blocks the pre-invoice.
                                If bContabilizaFactura AndAlso oGeneral.idCxCProcesoDeContabilizacion = CLS_GeneralConfigInfo.eProcesoContabilizacion.GrupoDorlaTix Then
                                    ' This BAL is used here to look up the customer and to
                                    ' validate dollar accounts and product accounts. After the CFD
                                    ' is created, a separate instance of the same class posts the
                                    ' invoice.
                                    Dim oSMBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL

                                    'Consulta del cliente
                                    ClienteInfo = Nothing

                                    ClienteInfo = oSMBAL.GetClient(oOperacionInfo.Receptor.Rfc, oOperacionInfo.Receptor.NombreComercial)

                                    If ClienteInfo Is Nothing Then
                                        MessageBox.Show("El Cliente RFC[" & oOperacionInfo.Receptor.Rfc & "], Nombre comercial [" & oOperacionInfo.Receptor.NombreComercial & "] no existe en Catálogo de Clientes. Prefactura: " & strSerie & intDocNumber,
                                                "Clientes", MessageBoxButtons.OK)
                                        GoTo Siguiente
                                    End If

                                    If oOperacionInfo.Moneda = "MXN" AndAlso (String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso bContabilizaFactura)) Then
                                        'Marcar Error
                                        MessageBox.Show("El Cliente " & ClienteInfo.RFC & " no Tiene una CveCtaContable. Prefactura: " & strSerie & intDocNumber, "Clientes",
                                                                            MessageBoxButtons.OK)
                                        GoTo Siguiente
                                    End If

                                    If oOperacionInfo.Moneda = "USD" Then
                                        ' Validaciones de las cuentas contables dólares
                                        Dim oStrModenaExtranjera As String = ""
                                        ' A non-empty string returned by the dollar-account check
                                        ' is the reason the row is blocked, and it is shown as is.
                                        oStrModenaExtranjera = oSMBAL.ValidaCuentasConfiguradasDolares(ClienteInfo.RFC, ClienteInfo.NombreComercial)
                                        If Not String.IsNullOrEmpty(oStrModenaExtranjera) Then
                                            MessageBox.Show("Factura en Dólares. " & oStrModenaExtranjera & " Cliente RFC: " & ClienteInfo.RFC & " Prefactura: " & strSerie & intDocNumber, "Clientes",
                                                                            MessageBoxButtons.OK)
                                            GoTo Siguiente
                                        End If
                                    End If


                                    Dim strProductos As String = ""

                                    ' Validaciones de productos deben tener dos cuentas contables
                                    For x As Integer = 0 To oOperacionInfo.Detalle.Count - 1

                                        Dim strCveProducto As String = oOperacionInfo.Detalle.Item(x).Identificacion.ToString.Trim
                                        ' Each product key is trimmed before it is validated.
                                        ' Every failing product adds one line to a combined
                                        ' message, so the user sees all problems for the row in a
                                        ' single box.
                                        Dim MsgProducto = oSMBAL.ValidaProductosSin2cuentas(strCveProducto)

                                        If Not String.IsNullOrEmpty(MsgProducto) Then
                                            strProductos &= "Producto: " & strCveProducto & ". " & MsgProducto & " Prefactura: " & strSerie & intDocNumber & vbCrLf
                                        End If

                                    Next

                                    If Not String.IsNullOrEmpty(strProductos) Then
                                        'Marcar Error
                                        MessageBox.Show(strProductos, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        GoTo Siguiente
                                    End If

                                End If

                                If SeGenero Then
                                    ' The addenda is chosen by receiver RFC, operation type and
                                    ' order number, and it is passed to every CFD creation attempt
                                    ' for this row.
                                    Dim oAddenda As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(oOperacionInfo.Receptor.Rfc, oOperacionInfo.TipoComprobante.TipoOperacion, oOperacionInfo.NumeroOrden)
                                    Dim oCfdInfo As CLS_ComprobanteInfo

                                    ' Applies only to income vouchers paid in one installment
                                    ' (PUE) under versions 3.3/4.0. The user decides whether the
                                    ' payment is generated together with the invoice.
                                    If (oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) AndAlso oOperacionInfo.TipoComprobante.TipoCfd = CType(TypeCFD.Ingreso, TypeCFD) AndAlso oOperacionInfo.MetodoPago = "PUE" Then

                                        Dim Continuar As Object = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?", "Pago", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                                        ' GenPago records the answer on the operation, for CFD
                                        ' creation to read.
                                        oOperacionInfo.GenPago = IIf(Continuar = DialogResult.Yes, True, False)

                                        ' Answering No ends the whole batch through Exit Sub, not
                                        ' just this row.
                                        If Continuar = DialogResult.Yes Then

                                            ' Process 0 always needs the customer's account to
                                            ' exist in the chart of accounts. Process 2 needs it
                                            ' only for MXN, and USD has no check here. A missing
                                            ' account ends the batch.
                                            If oGeneral.idCxCProcesoDeContabilizacion = 0 AndAlso IsNothing((New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL).GetCuentaInfo(ClienteInfo.CveCtaContable)) Then
                                                MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", ClienteInfo.CveCtaContable))
                                                Exit Sub
                                            ElseIf oGeneral.idCxCProcesoDeContabilizacion = 2 Then

                                                If oOperacionInfo.Moneda = "MXN" AndAlso IsNothing((New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL).GetCuentaInfo(ClienteInfo.CveCtaContable)) Then
                                                    MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", ClienteInfo.CveCtaContable))
                                                    Exit Sub
                                                ElseIf oOperacionInfo.Moneda = "USD" Then
                                                    ' validaciones de cuentas contables en dólares
                                                End If
                                            End If

                                            ' When the operation carries no payment account, the
                                            ' account-help routine fills a temporary ButtonEdit,
                                            ' and its EditValue becomes the account. Leaving it
                                            ' empty ends the batch.
                                            If String.IsNullOrEmpty(oOperacionInfo.CveCtaContablePago) Then
                                                Dim txt As New ButtonEdit
                                                RecepcionDePagos.AyudaCuentasPago(txt)

                                                If txt.EditValue IsNot Nothing Then
                                                    oOperacionInfo.CveCtaContablePago = txt.EditValue
                                                Else
                                                    MessageBox.Show("Debe seleccionar una cuenta de banco para el pago.")
                                                    Exit Sub
                                                End If

                                            End If

                                        Else

                                            Exit Sub

                                        End If

                                    End If

                                    ' When PeriodicidadSAT is set, any missing receiver name or
                                    ' business name defaults to "PUBLICO EN GENERAL".
                                    If oOperacionInfo.PeriodicidadSAT IsNot Nothing Then
                                        If oOperacionInfo.Receptor.NombreComercial Is Nothing Then
                                            oOperacionInfo.Receptor.NombreComercial = "PUBLICO EN GENERAL"
                                        End If

                                        If oOperacionInfo.Receptor.RazonSocial Is Nothing Then
                                            oOperacionInfo.Receptor.RazonSocial = "PUBLICO EN GENERAL"
                                        End If
                                    End If

                                    ' Reset before the attempt, so a failed creation leaves it
                                    ' Nothing and the marking, posting and printing below are
                                    ' skipped.
                                    oCfdInfo = Nothing
                                    Try
                                        ' An error about a transfer outside its lower/upper limit
                                        ' triggers one retry with the BAL's m_ErrorLimites flag
                                        ' on. The flag is cleared after the retry succeeds, and a
                                        ' second failure reaches the outer handler.
                                        oCfdInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(oOperacionInfo, oAddenda)
                                    Catch ex As Exception
                                        If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
                                            oOperacionBAL.m_ErrorLimites = True
                                            oCfdInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(oOperacionInfo, oAddenda)
                                            oOperacionBAL.m_ErrorLimites = False
                                        ElseIf ex.Message.Contains("no puede timbrarse debido a que ya existe un UUID para ese folio.") Then
                                            ' When the folio already has a UUID,
                                            ' ImportacionComprobante receives the operation and
                                            ' the error text. This row then counts as not
                                            ' generated.
                                            ImportacionComprobante(oOperacionInfo, ex.Message)
                                            SeGenero = False
                                        Else
                                            ' On any other error oCfdInfo stays Nothing: the row
                                            ' is not marked, posted or printed, and, as in the
                                            ' import branch above, SeGenero is cleared.
                                            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            SeGenero = False
                                        End If

                                    End Try

                                    ' This comprobante BAL runs on the system connection string
                                    ' and is used only to print or e-mail the invoice and any
                                    ' credit note made from it.
                                    Dim oCfdComprobante = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                    If Not oCfdInfo Is Nothing Then
                                        ' Marking the grid row's IsGenerated column happens before
                                        ' posting, so it stays marked even if posting later
                                        ' throws.
                                        TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView).Item("IsGenerated") = 1

                                        'Contabilizamos
                                        If bContabilizaFactura Then

                                            ' Process 0 posts invoices and credit notes through
                                            ' the general accounting BAL. GrupoDorlaTix posts
                                            ' only invoices.
                                            If oGeneral.idCxCProcesoDeContabilizacion = 0 Then
                                                ' The posting uses the invoice's series and folio to
                                                ' fetch the book document that ContabilizaFactura or
                                                ' ContabilizaNotaDeCredito receives.
                                                Dim strPoliza As String = ""
                                                Dim oCxCBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                                Dim idBook As Integer = oSerieInfo.BookId

                                                Dim strFolio As String = oOperacionInfo.FolioNumber
                                                Dim strSerieFactura As String = oSerieInfo.Serie

                                                Dim oDocInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oCxCBAL.ObtenInfoFACTURA(strSerieFactura, strFolio)

                                                ' The voucher type is looked up again from the
                                                ' series. Income posts as an invoice with "F", and
                                                ' expense takes the credit-note path below.
                                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                    strPoliza = oCxCBAL.ContabilizaFactura("F", oDocInfo)
                                                    MessageBox.Show("CxC Contabilización Factura: " & strPoliza, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If


                                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                                    Dim uuidFactura As String

                                                    ' For a credit note, the related invoice's UUID is
                                                    ' read from the document header. It is used to load
                                                    ' that invoice's comprobante, series and original
                                                    ' operation.
                                                    uuidFactura = oDocInfo.dtEnc.Rows(0).Item("UUIDCFDIRelacionado").ToString
                                                    Dim oCfdiComprobante As CLS_ComprobanteInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().GetComprobanteByUUID(uuidFactura)
                                                    Dim oBalOperacion As New BusinessLayer.CLS_OperacionBAL
                                                    Dim tmpSerie As CLS_SerieInfo = oSerie.GetSeriesBySerie(oCfdiComprobante.FolioSeries)
                                                    Dim tmpOperacion As CLS_OperacionInfo = oBalOperacion.GetOperacionByComprobante(tmpSerie, oCfdiComprobante.OperationBookId, oCfdiComprobante.OperationId)

                                                    Dim CtaBanco As String = String.Empty
                                                    ' A bank account is chosen only when the related
                                                    ' invoice was PUE. The user may pick one, and
                                                    ' picking nothing or answering No falls back to
                                                    ' CuentaPagoDefault. For any other payment method an
                                                    ' empty account is passed.
                                                    If tmpOperacion.MetodoPago = "PUE" Then
                                                        Dim resp As DialogResult = MessageBox.Show("¿Desea seleccionar una nueva cuenta de banco para el movimiento del pago?. De lo contrario se aplicara la cuenta de pago default", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                                        If resp = DialogResult.Yes Then

                                                            Dim CtrlEmpresa = New DevExpress.XtraEditors.ButtonEdit
                                                            RecepcionDePagos.AyudaCuentasPago(CtrlEmpresa)
                                                            If Not CtrlEmpresa.EditValue Is Nothing Then
                                                                CtaBanco = CStr(CtrlEmpresa.EditValue)
                                                            Else
                                                                CtaBanco = oGeneral.CuentaPagoDefault
                                                            End If
                                                        Else
                                                            CtaBanco = oGeneral.CuentaPagoDefault
                                                        End If
                                                    End If

                                                    strPoliza = oCxCBAL.ContabilizaNotaDeCredito("F", oDocInfo, tmpOperacion, CtaBanco)
                                                    MessageBox.Show("CxC Contabilización Nota de Crédito: " & strPoliza, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If

                                            Else
                                                ' Among the other processes, only GrupoDorlaTix
                                                ' posts, and only income vouchers. Expense vouchers
                                                ' and other process ids are left unposted here.
                                                Select Case oGeneral.idCxCProcesoDeContabilizacion
                                                    Case CLS_GeneralConfigInfo.eProcesoContabilizacion.GrupoDorlaTix
                                                        Dim strPoliza As String = ""
                                                        Dim oCxCBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DorlaTix.CLS_ContabilizaBAL
                                                        Dim idBook As Integer = oSerieInfo.BookId

                                                        Dim strFolio As Integer = oOperacionInfo.FolioNumber
                                                        Dim strSerieFactura As String = oSerieInfo.Serie

                                                        Dim oDocInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oCxCBAL.ObtenInfoFACTURA(strSerieFactura, strFolio)


                                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                            strPoliza = oCxCBAL.ContabilizaFactura("F", oDocInfo)
                                                            MessageBox.Show("CxC Contabilización Factura GSM: " & strPoliza, "", MessageBoxButtons.OK,
                                                                    MessageBoxIcon.Information)
                                                        End If
                                                End Select
                                            End If

                                        End If

                                        ' An income CFD related with type "07" causes a credit
                                        ' note to be derived from it. The message below labels
                                        ' that note as the advance ("anticipo") credit note.
                                        If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso AndAlso oOperacionInfo.TipoRelacionCFDIRelacionado = "07" Then
                                            Dim oCfdRelacionBAL = New CLS_DocumentoRelacionBAL
                                            Dim oNotaInfo = New CLS_OperacionInfo

                                            ' The relation status is set on the new CFD before the
                                            ' note is created from it.
                                            oCfdRelacionBAL.SetEstatusRelacion(oCfdInfo, True)
                                            oNotaInfo = oCfdRelacionBAL.CreateNotaByComprobante(oCfdInfo)


                                            If Not IsNothing(oNotaInfo) Then

                                                Dim oAddendaNota As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(oNotaInfo.Receptor.Rfc, oNotaInfo.TipoComprobante.TipoOperacion, oNotaInfo.NumeroOrden)
                                                ' The note gets its own addenda lookup and its own
                                                ' CFD, without the retry handling used for the
                                                ' invoice.
                                                Dim oCfdNotaInfo As CLS_ComprobanteInfo = oOperacionBAL.CreateCfdWithLorvavexLibrary2(oNotaInfo, oAddendaNota)
                                                ' The print/send flags follow the settings. With
                                                ' both on, both are passed as True. With send only,
                                                ' False and True are passed. Otherwise True and
                                                ' False are passed.
                                                If Not oCfdNotaInfo Is Nothing AndAlso (gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar) Then
                                                    If oGeneral.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                                        oCfdComprobante.PrintAndSendByMail(oCfdNotaInfo, True, True)
                                                    ElseIf gGeneralConfig.SeEnviaAlGenerar Then
                                                        oCfdComprobante.PrintAndSendByMail(oCfdNotaInfo, False, True)
                                                    Else
                                                        oCfdComprobante.PrintAndSendByMail(oCfdNotaInfo, True, False)
                                                    End If
                                                End If

                                                If bContabilizaFactura Then

                                                    Dim strPoliza As String = ""
                                                    Dim oCxCBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
                                                    Dim idBook As Integer = oNotaInfo.Serie.BookId

                                                    Dim strFolio As Integer = oNotaInfo.FolioNumber
                                                    Dim strSerieFactura As String = oNotaInfo.Serie.Serie

                                                    Dim oDocInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = oCxCBAL.ObtenInfoFACTURA(strSerieFactura, strFolio)


                                                    ' The advance note is posted with type "N", no
                                                    ' related operation and an empty bank account.
                                                    strPoliza = oCxCBAL.ContabilizaNotaDeCredito("N", oDocInfo, Nothing, "")

                                                    MessageBox.Show("CxC Contabilización Nota de Crédito del anticipo: " & strPoliza, "", MessageBoxButtons.OK, MessageBoxIcon.Information)


                                                End If
                                            End If
                                        End If
                                        ' Only operations without a recurring-invoice id call
                                        ' GenerarFacturaFija, with the new CFD and the operation.
                                        If oOperacionInfo.IDFacturaFija <= 0 Then
                                            GenerarFacturaFija(oCfdInfo, oOperacionInfo)
                                        End If
                                        ' The same print/send flag pairing as for the credit note,
                                        ' applied to the invoice itself.
                                        If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then
                                            If oGeneral.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                                oCfdComprobante.PrintAndSendByMail(oCfdInfo, True, True)
                                            ElseIf gGeneralConfig.SeEnviaAlGenerar Then
                                                oCfdComprobante.PrintAndSendByMail(oCfdInfo, False, True)
                                            Else
                                                oCfdComprobante.PrintAndSendByMail(oCfdInfo, True, False)
                                            End If
                                        End If
                                    End If
                                End If

                                ' Only rows that reach this point advance the bar. The DoEvents
                                ' call lets the progress control repaint between rows.
                                XtraProgressControl1.PerformStep()

                                Application.DoEvents()
                            End If

                        End If
Siguiente:

                    Next
                    ' After the loop the selection is cleared and InitData reloads the grid, so
                    ' the next click starts from fresh data.
                    XtraProgressControl1.Visible = False
                    TempGridCheckMarksSelection.ClearSelection()

                    TempGridCheckMarksSelection.ClearSelection()
                    Call InitData()
                    ' The summary appears only when the last processed row left SeGenero True.
                    If SeGenero Then
                        Dim strFacOlect As String = "generado(s) correctamente"
                        Dim strCFD As String = String.Empty
                        Dim Legends As String = String.Empty

                        ' Once any row was older than the process month, this text replaces the
                        ' success text.
                        If AntesdelMesProceso Then
                            strFacOlect = "Existen facturas que son anterior al Mes y Año en proceso"
                        End If

                        ' The label depends on the version. CFD and CFDI 2.2 read "CFD(s)". CFDI
                        ' and CFDI 3.2 read "CFDi(s)", plus a test-mode legend when not in
                        ' production. Any other version leaves the label empty.
                        If oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD OrElse oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                            strCFD = "CFD(s)"
                        ElseIf oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                            If Not oGeneral.CFDIEnProduccion Then
                                strCFD = "CFDi(s)"
                                Legends = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
                                ' Jumping to leyendas skips the production check, so the test
                                ' legend stays in the message.
                                GoTo leyendas
                            End If
                        End If

                        If oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse oGeneral.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then

                            If oGeneral.CFDIEnProduccion Then
                                strCFD = "CFDi(s)"
                            End If

                        End If

leyendas:
                        ' For example, CFDI 3.2 in production with no old rows shows "CFDi(s)
                        ' generado(s) correctamente. ".
                        MessageBox.Show(String.Format("{0} {1}. {2}", strCFD, strFacOlect, Legends), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                End If

            Else
                MessageBox.Show("Debe seleccionar al menos un documento para generar.")
            End If



        Catch ex As Exception
            ' Any exception not handled inside the loop ends the batch and shows only the
            ' exception message.
            MessageBox.Show(ex.Message & "")
        Finally
            ' Runs after success, after an exception and after any Exit Sub, so the progress
            ' control is always hidden and the checks are cleared.
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()

        End Try

    End Sub

    ''' <summary>
    ''' Exports the grid's current contents to an Excel file and opens it.
    ''' </summary>
    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExcel.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ' Opens the print preview of the grid view as currently shown.
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub searchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles searchBarButtonItem.ItemClick
        ' Shows the grid view's find panel for searching its rows.
        GridView1.ShowFindPanel()
    End Sub

End Class
