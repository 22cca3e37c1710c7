' Re-invoices one previously stamped income invoice into the current month when the ribbon button
' is clicked. The handler confirms with the user, checks the grid selection and the period shown,
' loads the invoice with CLS_ComprobanteBAL, and copies its prefactura into a new operation
' through InvoiceFunctions.CopyOperationRefacturacion. It then reloads that copy with
' OperacionBAL, dates it now, and validates client and product accounts for the configured posting
' route before stamping it with CreateCfdWithLorvavexLibrary2. After a successful stamp it can
' print or mail the result, post it to accounts receivable and build a related credit note, and it
' finally stores the new operation id on the original invoice. The shared bEnableEvents flag, the
' wait form and the cursor are set at the start and restored in the Finally block on every exit.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub RefacturacionBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RefacturacionBarButtonItem.ItemClick
        ' bEnableEvents works as a re-entrancy guard, so a click while a run is in progress does
        ' nothing. Every exit path, including Return and Exit Sub inside the Try, reaches the
        ' Finally that sets it back to True.
        If bEnableEvents Then
            bEnableEvents = False

            ' The wait cursor stays on until the Finally block, which covers the confirmation
            ' dialog and all message boxes shown during the run.
            Me.Cursor = Cursors.WaitCursor


            Dim OpId As Integer
            Dim LastInvoiceDate As Date = Nothing
            Dim ClienteCtasIncompletas As Boolean = False
            ' mes and anio start as the current month and year and are replaced later by the
            ' working-period project variables when those exist.
            Dim mes As Integer = Now.Month
            Dim anio As Integer = Now.Year
            Dim prodNotAsgCta As String = ""
            ' AllProdOk starts True and is set to False only by the product account check of
            ' posting route 0. When it is False, stamping is skipped and the offending product is
            ' reported instead.
            Dim AllProdOk As Boolean = True
            Dim FacturasFueraDePeriodoDeTrabajo As Boolean = False
            ' numSeriesTimbradas stays at its default of 0 until a CFDI is stamped, and it gates
            ' both posting and the final success message.
            Dim numSeriesTimbradas As Integer
            Dim NumberOfSeriesSelected As Integer = 0
            Dim BanderaOk As Boolean = False
            Dim BanderaError As Boolean = False

            Dim SerieInfo As New CLS_SerieInfo
            Dim oSeriesBAL As New CLS_SerieBAL
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL


            Dim OperacionInfo As CLS_OperacionInfo
            Dim ClienteInfo As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
            Dim documentoCliente As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            Dim RecepcionPagos As CLS_RecepcionPagos

            Try

                ' The month name is taken from the es-ES culture and title-cased with the current
                ' culture's TextInfo, so the prompts show a capitalised Spanish month name
                ' whatever the machine language is.
                Dim dateTimeFormats As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo("es-ES", False).DateTimeFormat
                Dim MonthName As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(dateTimeFormats.GetMonthName(DateAndTime.Month(DateAndTime.Now)))

                ' Cancelling returns before the wait form opens, and the Finally block still
                ' restores the cursor and the event flag.
                If MessageBox.Show($"Se copiará su prefactura y posteriormente se timbrará en el mes actual [{MonthName}],{vbCrLf}¿Desea continuar con el proceso de refacturación?", "Pregunta", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then Return


                ' The wait form is opened only when it is not already showing; its description
                ' text is updated at each stage so the user can see which step is running.
                If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Validando factura seleccionada...")
                SetProgramMessage("Validando Refacturación...")


                ' Exactly one checked row is required. With two or more, the selection is cleared
                ' so the user starts over, which means NumberOfSeriesSelected is 1 on the only
                ' path that continues.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para generar la refacturación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show($"Se ha seleccionado más de una Factura,{vbCrLf}solo se puede Refacturar de una por una.{vbCrLf}No se realizará ninguna acción.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    Else
                        NumberOfSeriesSelected = TempGridCheckMarksSelection.SelectedCount
                    End If
                End If


                ' Only periods before the current month of the current year pass. If the current
                ' month is 6, choosing month 6 or 7 of this year is rejected and month 5 passes;
                ' any month of an earlier year passes because the year test fails.
                If GetMesNumber(MonthComboBoxEdit.Text) >= Now.Month And CInt(YearSpinEdit.Value) = Now.Year Then

                    MessageBox.Show($"Solo se pueden refacturar comprobantes de meses anteriores al mes actual [{MonthName}].", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If

                SplashScreenManager1.SetWaitFormDescription("Iniciando proceso de refacturación...")
                SetProgramMessage("Proceso de refacturación iniciado...")

                ' One Comprobante variable is reused throughout. It is first filled with the
                ' selected keys, then replaced by the loaded invoice, and later reset and
                ' reassigned to the newly stamped CFDI.
                Dim Comprobante As New CLS_ComprobanteInfo
                Dim oComprobanteBAL As New CLS_ComprobanteBAL

                For TS As Integer = 0 To NumberOfSeriesSelected - 1

                    ' num_doc and BookId are the keys that GetComprobante needs to load the full
                    ' invoice; the remaining columns are read straight from the grid row.
                    Dim ComprobanteId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(TS), DataRowView)("num_doc"))
                    Dim ComprobanteBookId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(TS), DataRowView)("BookId"))
                    ' Total and Saldo are converted from their text through Decimal, and they are
                    ' only compared after rounding to two decimals.
                    Dim Total As Double = CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString())
                    Dim Saldo As Double = CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString())
                    Dim UUID As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString()
                    Dim FolioSeries As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString()
                    Dim FolioNumber As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString()
                    Dim IsCancelledSAT As Boolean = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")
                    Dim IsCancelled As Boolean = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelled")

                    Comprobante.Id = ComprobanteId
                    Comprobante.ComprobanteBookId = ComprobanteBookId
                    Comprobante = oComprobanteBAL.GetComprobante(Comprobante)

                    ' LastInvoiceDate keeps the original invoice date, and it is passed to
                    ' CopyOperationRefacturacion together with the original UUID.
                    LastInvoiceDate = Comprobante.InvoiceDate
                    ' ComprobanteOriginal holds on to the loaded invoice because Comprobante is
                    ' set to Nothing and reused for the new CFDI before the original is saved with
                    ' the new operation id.
                    Dim ComprobanteOriginal As CLS_ComprobanteInfo = Comprobante

                    ' The series found from the folio series text drives several later steps: the
                    ' type check, the omit-invoice flag, the operation reload and the posting
                    ' lookups.
                    SerieInfo = oSeriesBAL.GetSeriesBySerie(FolioSeries)

                    ' Only series whose operation type is income (Ingreso) can be re-invoiced. The
                    ' type is resolved through the series, not read from the invoice.
                    If Not New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                        MessageBox.Show("Solo pueden refacturarse comprobantes de tipo [Ingresos].", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' A positive OpearationIdRefacturado is exactly what this handler writes after
                    ' success, so it marks an invoice that was already re-invoiced.
                    If Comprobante.OpearationIdRefacturado > 0 Then
                        MessageBox.Show("Este comprobante ya ha sido refacturado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    SplashScreenManager1.SetWaitFormDescription("Validando cancelado de la factura seleccionada...")

                    ' The stored invoice version must match the configured CFDI version, meaning
                    ' 3.3 with CFDI33 or 4.0 with CFDI40. Otherwise this row is passed over
                    ' without any message.
                    If (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And Comprobante.Version = "3.3") OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 And Comprobante.Version = "4.0") Then
                        ' An unpaid invoice has Saldo equal to Total. For example, Total 1160.00
                        ' with Saldo 1160.00 passes, while Saldo 580.00 shows that a payment was
                        ' applied, and the process stops.
                        If Not Math.Round(Total, 2) = Math.Round(Saldo, 2) Then
                            MessageBox.Show("Solo pueden refacturarse facturas sin pagos realizados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Copiando prefactura de la factura seleccionada...")
                        SetProgramMessage("Intentando copiar la prefactura de la factura seleccionada...")

                        ' The prefactura of the selected invoice is copied with the literal "04",
                        ' the original UUID and the original date. The call returns the new
                        ' operation id, which every later step uses to load the copy.
                        OpId = InvoiceFunctions.CopyOperationRefacturacion(NumberOfSeriesSelected, ComprobanteId, ComprobanteBookId, FolioSeries, "04", UUID, LastInvoiceDate)

                        SplashScreenManager1.SetWaitFormDescription("Timbrando prefactura copiada de la factura seleccionada...")
                        SetProgramMessage("Intentando timbrar la prefactura de la factura seleccionada...")

                        ' A single timestamp is taken so that InvoiceDate and FechaFactura of the
                        ' copy get the same value.
                        Dim dtNow As Date = DateAndTime.Now
                        ' result is not changed after this point, so the stamping branch below is
                        ' always entered.
                        Dim result As DialogResult = DialogResult.OK

                        TipoComprobanteBAL = New CLS_TipoComprobanteBAL

                        Dim ProjVariableBAL As New CLS_ProjectVariableBAL

                        Dim projVariableInfo As CLS_ProjectVariableInfo
                        ' The working period comes from the MesProceso and AnioProceso project
                        ' variables under Polizas. When either variable is missing, the current
                        ' month or year is used instead.
                        projVariableInfo = ProjVariableBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
                        If projVariableInfo IsNot Nothing Then
                            mes = projVariableInfo.NumeroValue
                        Else
                            mes = Now.Month
                        End If

                        projVariableInfo = ProjVariableBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
                        If projVariableInfo IsNot Nothing Then
                            anio = projVariableInfo.NumeroValue
                        Else
                            anio = Now.Year
                        End If

                        SplashScreenManager1.SetWaitFormDescription("Validando folios...")

                        Dim SerieBAL = New CLS_SerieBAL
                        Dim seriesComprobantes As List(Of CLS_SerieInfo)
                        ' The full list of series is loaded only so each one can be checked for
                        ' how many folios it has left.
                        seriesComprobantes = SerieBAL.GetSeriesComprobantes

                        If Not gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 AndAlso
                       Not gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                            For Each seriesComprobante As CLS_SerieInfo In seriesComprobantes

                                Dim SerieInfo2 As CLS_SerieInfo = SerieBAL.GetSerie(seriesComprobante.Id)
                                ' This warns when a tenth of a series' folios remain. For
                                ' LastFolio 1000 the result is -100 + 1000 = 900, so the warning
                                ' fires when NextFolio is 901 and reports 100 folios left; the
                                ' Double result is rounded when assigned to Integer.
                                Dim Resultado As Integer = -(SerieInfo2.LastFolio * 0.1) + SerieInfo2.LastFolio
                                If Resultado = SerieInfo2.NextFolio - 1 Then
                                    MessageBox.Show($"La serie {SerieInfo2.Serie.ToString().Trim()} está a {SerieInfo2.LastFolio - Resultado} folios de terminar.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            Next

                        End If

                        ' The payments helper receives this form's message bar and wait form. Here
                        ' it is used only for the bank-account picker of PUE payments.
                        RecepcionPagos = New CLS_RecepcionPagos
                        RecepcionPagos.ProgramMessageBarStaticItem = Me.ProgramMessageBarStaticItem
                        RecepcionPagos.SplashScreenManager1 = SplashScreenManager1

                        If result = DialogResult.OK Then

                            ' The loop works on the single copied operation (OpId) and the one
                            ' SerieInfo, so Continue For ends the attempt for this invoice.
                            For i As Integer = 0 To NumberOfSeriesSelected - 1

                                ' A series flagged OmitirFactura does not generate invoices, and
                                ' the operation is skipped after the message.
                                If SerieInfo.OmitirFactura Then
                                    MessageBox.Show("Esta serie no está configurada para generar facturas.")
                                    Continue For
                                Else

                                    Dim TipoComprobante As CLS_TipoComprobanteInfo
                                    TipoComprobante = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                                    ' The copied operation is reloaded, its dates are overwritten
                                    ' with the current time, and the full type object is attached.
                                    ' The addenda lookup and the PUE checks rely on that type
                                    ' object.
                                    OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, OpId)

                                    OperacionInfo.InvoiceDate = dtNow
                                    OperacionInfo.FechaFactura = dtNow
                                    OperacionInfo.TipoComprobante = TipoComprobante

                                    ' The new date must not fall before day 1 of the working
                                    ' period. With working month 5 and now in month 6 of the same
                                    ' year, the check passes; if the working period is set after
                                    ' now, the operation is flagged as out of period and left
                                    ' unstamped.
                                    If OperacionInfo.InvoiceDate < New Date(anio, mes, 1) Then
                                        FacturasFueraDePeriodoDeTrabajo = True
                                        Continue For

                                    Else

                                        ' An IDCliente of 0 means no client id was stored, so the
                                        ' client is looked up by RFC alone.
                                        If OperacionInfo.IDCliente = 0 Then
                                            ClienteInfo = documentoCliente.GetClient(OperacionInfo.Receptor.Rfc)
                                        Else
                                            ClienteInfo = documentoCliente.GetClient(OperacionInfo.Receptor.Rfc, OperacionInfo.IDCliente)
                                        End If


                                        'Validacion Cliente CveCtaContable

                                        SplashScreenManager1.SetWaitFormDescription("Validando cliente...")

                                        ' An operation with no detail lines gets no further
                                        ' processing and is not stamped.
                                        If OperacionInfo.Detalle.Count > 0 Then

                                            ' FiltrasPolizas decides both whether accounts are
                                            ' validated and whether the stamped invoice is posted.
                                            ' It starts from the automatic CxC posting setting.
                                            Dim FiltrasPolizas As Boolean = gGeneralConfig.CxCContabilizaAutomatica

                                            ' The general configuration book eConfigGral is opened
                                            ' at document 1, and its first header row supplies the
                                            ' settings for filtering invoices to postings.
                                            Dim CfgGral As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                                            CfgGral.SetNumDocto(1)

                                            ' The filter switch is compared with "S" ignoring
                                            ' case, so "s" also turns the filter on.
                                            If String.Compare(CfgGral.dtEnc.Rows(0)("FiltraFacturasAPolizas"), "S", True) = 0 Then
                                                ' String.Compare returns an Integer, which is
                                                ' combined with the Boolean through And and
                                                ' converted back to Boolean. If the filter key
                                                ' equals MetodoPago (case-sensitive), the compare
                                                ' gives 0, the result is False and the invoice is
                                                ' not posted; any other result, -1 or 1, leaves the
                                                ' value equal to CxCContabilizaAutomatica.
                                                FiltrasPolizas = String.Compare(CfgGral.dtEnc.Rows(0)("CveFiltroFacturasAPolizas"), OperacionInfo.MetodoPago, False) And gGeneralConfig.CxCContabilizaAutomatica
                                            End If

                                            ' idCxCProcesoDeContabilizacion selects the posting
                                            ' route. Value 0 uses Procesos.CLS_ContabilizaBAL, 2
                                            ' uses the DorlaTix variant, and 1 posts nothing in
                                            ' this handler.
                                            If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                                ' Route 0 rejects a client without CveCtaContable in
                                                ' two cases: always under CFDI 3.3, and under CFDI
                                                ' 4.0 only when the invoice is going to be posted.
                                                If (String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
                                                (String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso FiltrasPolizas) Then

                                                    MessageBox.Show("El Cliente " + ClienteInfo.RFC + " no Tiene una CveCtaContable. Prefactura: " + FolioSeries + CStr(OpId), "Clientes", MessageBoxButtons.OK)
                                                    Continue For

                                                Else

                                                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso FiltrasPolizas) Then

                                                        Dim dtProd As DataTable
                                                        ' cxc_ObtenProductosSinCuenta returns the products
                                                        ' that have no account. Each detail key is looked up
                                                        ' in that table with single quotes doubled, so the
                                                        ' Select filter expression stays valid.
                                                        dtProd = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()

                                                        For iP As Integer = 0 To OperacionInfo.Detalle.Count - 1
                                                            Dim dr() As DataRow = dtProd.Select("Clave='" & OperacionInfo.Detalle(iP).Identificacion.ToString().Replace("'", "''") & "'")
                                                            If IsNothing(dr) = False Then
                                                                If dr.Length > 0 Then
                                                                    ' Only the last offending product key is kept for
                                                                    ' the message, while AllProdOk records that at least
                                                                    ' one such product was found.
                                                                    prodNotAsgCta = OperacionInfo.Detalle(iP).Identificacion.ToString()
                                                                    AllProdOk = False
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                End If
                                            End If

                                            If FiltrasPolizas Then
                                                ' Route 2 validates against the DorlaTix catalog in
                                                ' three steps: the client by RFC and trade name, the
                                                ' accounts for the invoice currency, and then every
                                                ' product.
                                                If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                                                    'Valida cliente
                                                    Dim ctbBALContabiliza As New Procesos.DorlaTix.CLS_ContabilizaBAL
                                                    ' From here on, ClienteInfo is the client found in
                                                    ' the DorlaTix catalog by RFC and trade name. It
                                                    ' replaces the one loaded earlier, and the account
                                                    ' checks below use it.
                                                    ClienteInfo = Nothing
                                                    'primero si lo encuentra con el rfc:
                                                    ClienteInfo = ctbBALContabiliza.GetClient(OperacionInfo.Receptor.Rfc, OperacionInfo.Receptor.NombreComercial)
                                                    If IsNothing(ClienteInfo) Then
                                                        MessageBox.Show("El Cliente RFC[" & OperacionInfo.Receptor.Rfc & "], Nombre comercial [" & OperacionInfo.Receptor.NombreComercial & "] no existe en Catálogo de Clientes. Prefactura: " + FolioSeries + CStr(OpId), "Clientes", MessageBoxButtons.OK)
                                                        Continue For
                                                    End If
                                                    ' Pesos invoices need the client's own account.
                                                    ' Dollar invoices are checked with
                                                    ' ValidaCuentasConfiguradasDolares, where a
                                                    ' non-empty string means something is missing; other
                                                    ' currencies get no account check here.
                                                    If OperacionInfo.Moneda = "MXN" Then
                                                        ' No tiene configurada la cuenta contable en cliente
                                                        If (String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
                                                    (String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso FiltrasPolizas) Then
                                                            MessageBox.Show("El Cliente " + ClienteInfo.RFC + " no Tiene una CveCtaContable. Prefactura: " + FolioSeries + CStr(OpId), "Clientes", MessageBoxButtons.OK)
                                                            Continue For
                                                        End If
                                                    ElseIf OperacionInfo.Moneda = "USD" Then
                                                        'Validación de cuentas que necesitan estar configuradas en FacturaK
                                                        Dim msjValCtasUsd As String
                                                        msjValCtasUsd = ctbBALContabiliza.ValidaCuentasConfiguradasDolares(ClienteInfo.RFC, ClienteInfo.NombreComercial)
                                                        If Not String.IsNullOrEmpty(msjValCtasUsd) Then
                                                            MessageBox.Show("Factura en Dólares. " & msjValCtasUsd & " Cliente RFC: " & ClienteInfo.RFC & " Prefactura: " + FolioSeries + CStr(OpId), "Clientes", MessageBoxButtons.OK)
                                                            Continue For
                                                        End If
                                                    End If
                                                    'Valida Producto
                                                    Dim msgPOS As String = ""
                                                    ' Every product is checked before anything is
                                                    ' reported, so one message lists all products
                                                    ' lacking accounts, one per line, with the
                                                    ' prefactura reference.
                                                    For iP As Integer = 0 To OperacionInfo.Detalle.Count - 1
                                                        Dim clvProducto As String = OperacionInfo.Detalle(iP).Identificacion.ToString().Trim()
                                                        Dim valProducto = ctbBALContabiliza.ValidaProductosSin2cuentas(clvProducto)
                                                        If Not String.IsNullOrEmpty(valProducto) Then
                                                            msgPOS &= "Producto: " & clvProducto & ". " & valProducto & " Prefactura: " & FolioSeries & OpId & vbCrLf
                                                        End If
                                                    Next
                                                    If Not String.IsNullOrEmpty(msgPOS) Then
                                                        MessageBox.Show(msgPOS, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        Continue For
                                                    End If
                                                End If
                                            End If

                                            ' AllProdOk is False only when route 0 found a product
                                            ' without an account. Problems found by route 2 have
                                            ' already left the loop through Continue For.
                                            If AllProdOk Then
                                                'Verifica Addendas

                                                SplashScreenManager1.SetWaitFormDescription("Revisando si el cliente usa addenda...")
                                                ' The addenda settings for the receiver RFC, the
                                                ' operation type and the order number are fetched
                                                ' before stamping and passed to the stamping call.
                                                Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, OperacionInfo.TipoComprobante.TipoOperacion, OperacionInfo.NumeroOrden)

                                                ' Under CFDI 3.3 this block always runs. Under CFDI
                                                ' 4.0 it runs only for an income invoice with
                                                ' payment method PUE that is going to be posted.
                                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.MetodoPago = "PUE" AndAlso FiltrasPolizas) Then
                                                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                                        Dim oCuentaContable = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                                                        ' Route 0 requires the client's account to exist in
                                                        ' the chart of accounts. Exit Sub here ends the
                                                        ' whole run, leaving the copied operation unstamped
                                                        ' and the original invoice unmarked.
                                                        Dim cCtaInfCliente = oCuentaContable.GetCuentaInfo(ClienteInfo.CveCtaContable)
                                                        If IsNothing(cCtaInfCliente) Then
                                                            MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", ClienteInfo.CveCtaContable))
                                                            Exit Sub
                                                        End If
                                                    End If

                                                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
                                                        ' For route 2, only pesos invoices check the
                                                        ' client's account here, and a missing account ends
                                                        ' the whole run in the same way.
                                                        If OperacionInfo.Moneda = "MXN" Then
                                                            ' Verificar si existe cuenta
                                                            Dim oCuentaContable = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                                                            Dim cCtaInfCliente = oCuentaContable.GetCuentaInfo(ClienteInfo.CveCtaContable)
                                                            If IsNothing(cCtaInfCliente) Then
                                                                MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", ClienteInfo.CveCtaContable))
                                                                Exit Sub
                                                            End If
                                                        ElseIf OperacionInfo.Moneda = "USD" Then
                                                            'Se asigna una unica cuenta para todos los clientes. Se validan en VALIDACIONes mas arriba'
                                                        End If

                                                    End If


                                                    ' The user's answer also sets GenPago, which travels
                                                    ' to the stamping call inside OperacionInfo.
                                                    ' Answering No ends the whole run before stamping.
                                                    Dim ResultPagoPUE As Object = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?", "Pago", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                                    OperacionInfo.GenPago = IIf(ResultPagoPUE = DialogResult.Yes, True, False)

                                                    If ResultPagoPUE = DialogResult.Yes Then
                                                        If String.IsNullOrEmpty(OperacionInfo.CveCtaContablePago) Then 'Se ingresa por primera vez al no estar asignada
                                                            Dim aeCuentasPago As New DevExpress.XtraEditors.ButtonEdit
                                                            ' When the copy has no payment account, the
                                                            ' bank-account help fills a temporary ButtonEdit; if
                                                            ' nothing is chosen, the run ends.
                                                            RecepcionPagos.AyudaCuentasPago(aeCuentasPago)
                                                            If Not aeCuentasPago.EditValue Is Nothing Then
                                                                OperacionInfo.CveCtaContablePago = aeCuentasPago.EditValue
                                                            Else
                                                                MessageBox.Show("Debe seleccionar una cuenta de banco para el pago.")
                                                                Exit Sub
                                                            End If
                                                        End If
                                                    Else
                                                        Exit Sub
                                                    End If

                                                End If


                                                'SE Genera el CFDI'
                                                Comprobante = Nothing

                                                Try
                                                    SplashScreenManager1.SetWaitFormDescription("Timbrando comprobante...")
                                                    Comprobante = OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)

                                                Catch errEx As Exception

                                                    ' Only a failure whose message contains the
                                                    ' tax-limit text is retried, once, with
                                                    ' m_ErrorLimites set on OperacionBAL, and an
                                                    ' exception from the retry goes to the outer Catch.
                                                    ' Any other error is shown and Comprobante stays
                                                    ' Nothing.
                                                    If errEx.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") = True Then
                                                        OperacionBAL.m_ErrorLimites = True
                                                        Comprobante = OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)
                                                    Else
                                                        MessageBox.Show(errEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    End If

                                                End Try

                                                If Not Comprobante Is Nothing Then

                                                    ' The first Boolean passed to PrintAndSendByMail
                                                    ' follows SeImprimeAlGenerar and the second follows
                                                    ' SeEnviaAlGenerar. Both settings on gives (True,
                                                    ' True), send only gives (False, True), and print
                                                    ' only gives (True, False).
                                                    If gGeneralConfig.SeEnviaAlGenerar = True Or gGeneralConfig.SeImprimeAlGenerar = True Then
                                                        If gGeneralConfig.SeEnviaAlGenerar = True And gGeneralConfig.SeImprimeAlGenerar = True Then
                                                            oComprobanteBAL.PrintAndSendByMail(Comprobante, True, True)
                                                        Else
                                                            If gGeneralConfig.SeEnviaAlGenerar = True Then
                                                                oComprobanteBAL.PrintAndSendByMail(Comprobante, False, True)
                                                            Else
                                                                oComprobanteBAL.PrintAndSendByMail(Comprobante, True, False)
                                                            End If
                                                        End If
                                                    End If
                                                    numSeriesTimbradas = 1

                                                End If

                                                ' Posting happens only after a successful stamp, and
                                                ' only when FiltrasPolizas is True.
                                                If numSeriesTimbradas > 0 Then

                                                    If FiltrasPolizas Then
                                                        'aquí se revisa si se contabiliza no, porque si no se debe filtrar aquí mismo no se debe contabilizar
                                                        SplashScreenManager1.SetWaitFormDescription("Contabilizando comprobante...")
                                                        If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then


                                                            Dim msgCxcCont As String = ""
                                                            Dim ctbBALContabiliza = New Procesos.CLS_ContabilizaBAL

                                                            Dim bookId As Integer = SerieInfo.BookId
                                                            Dim ctaFacFolio As String = OperacionInfo.FolioNumber
                                                            ' Route 0 finds the stamped invoice's accounting
                                                            ' document by series and folio text and posts it as
                                                            ' type "F"; the text that comes back is shown to the
                                                            ' user.
                                                            Dim ctaBook As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ctbBALContabiliza.ObtenInfoFACTURA(SerieInfo.Serie, ctaFacFolio)
                                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                                msgCxcCont = ctbBALContabiliza.ContabilizaFactura("F", ctaBook)
                                                                MessageBox.Show("CxC Contabilización Factura: " & msgCxcCont, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                            End If
                                                        Else
                                                            ' Route 1 posts nothing here. Route 2 does the same
                                                            ' lookup and posting through the DorlaTix BAL, but
                                                            ' with the folio converted to a number.
                                                            Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                                                Case 1
                                                                Case 2
                                                                    Dim msgCxcCont As String = ""
                                                                    Dim ctbBALContabiliza = New Procesos.DorlaTix.CLS_ContabilizaBAL

                                                                    Dim bookId As Integer = SerieInfo.BookId
                                                                    ' The DorlaTix route needs a numeric folio. CInt
                                                                    ' throws on non-numeric text, which ends in the
                                                                    ' outer Catch.
                                                                    Dim ctaFacFolio As Integer = CInt(OperacionInfo.FolioNumber)
                                                                    Dim ctaBook As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ctbBALContabiliza.ObtenInfoFACTURA(SerieInfo.Serie, ctaFacFolio)
                                                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                                        msgCxcCont = ctbBALContabiliza.ContabilizaFactura("F", ctaBook)
                                                                        MessageBox.Show("CxC Contabilización Factura GSM: " & msgCxcCont, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                    End If
                                                            End Select
                                                        End If
                                                    End If

                                                End If

                                                'Generando CFDI Relacionado por Anticipo
                                                If New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.TipoRelacionCFDIRelacionado = "07" AndAlso Comprobante IsNot Nothing Then
                                                    ' When the copy carries relation type "07" and
                                                    ' stamping succeeded, the relation status of the
                                                    ' stamped CFDI is set and a credit note is built
                                                    ' from it. That note is then stamped, printed or
                                                    ' mailed with the same flags, and posted.
                                                    Dim oDocumentoRelacionBAL = New CLS_DocumentoRelacionBAL
                                                    Dim CFDiAnticipo = New CLS_OperacionInfo
                                                    oDocumentoRelacionBAL.SetEstatusRelacion(Comprobante, True)
                                                    CFDiAnticipo = oDocumentoRelacionBAL.CreateNotaByComprobante(Comprobante)

                                                    If Not IsNothing(CFDiAnticipo) Then
                                                        Dim AddendaInfoAnticipo = CLS_Addenda.SelectAddenda(CFDiAnticipo.Receptor.Rfc, CFDiAnticipo.TipoComprobante.TipoOperacion, CFDiAnticipo.NumeroOrden)
                                                        ' The credit note gets its own addenda lookup.
                                                        ' Unlike the invoice, a stamping error here is not
                                                        ' retried and goes straight to the outer Catch.
                                                        Dim ComprobanteAnticipo = OperacionBAL.CreateCfdWithLorvavexLibrary2(CFDiAnticipo, AddendaInfoAnticipo)

                                                        If Not ComprobanteAnticipo Is Nothing Then
                                                            If gGeneralConfig.SeEnviaAlGenerar = True Or gGeneralConfig.SeImprimeAlGenerar = True Then
                                                                If gGeneralConfig.SeEnviaAlGenerar = True And gGeneralConfig.SeImprimeAlGenerar = True Then
                                                                    oComprobanteBAL.PrintAndSendByMail(ComprobanteAnticipo, True, True)
                                                                Else
                                                                    If gGeneralConfig.SeEnviaAlGenerar = True Then
                                                                        oComprobanteBAL.PrintAndSendByMail(ComprobanteAnticipo, False, True)
                                                                    Else
                                                                        oComprobanteBAL.PrintAndSendByMail(ComprobanteAnticipo, True, False)
                                                                    End If
                                                                End If
                                                            End If
                                                            numSeriesTimbradas = 1
                                                        End If

                                                        'Contabilizando comprobante..'
                                                        If FiltrasPolizas Then
                                                            Dim msgCxcCont As String = ""
                                                            ' The credit note is always posted through
                                                            ' Procesos.CLS_ContabilizaBAL as type "N", whatever
                                                            ' idCxCProcesoDeContabilizacion is set to. The
                                                            ' lookup uses the invoice series together with the
                                                            ' note's folio converted to Integer.
                                                            Dim ctbBALContabiliza = New Procesos.CLS_ContabilizaBAL

                                                            Dim bookId As Integer = CFDiAnticipo.Serie.BookId
                                                            Dim ctaFacFolio As Integer = CFDiAnticipo.FolioNumber
                                                            Dim ctaBook As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = ctbBALContabiliza.ObtenInfoFACTURA(SerieInfo.Serie, ctaFacFolio)

                                                            msgCxcCont = ctbBALContabiliza.ContabilizaNotaDeCredito("N", ctaBook)
                                                            MessageBox.Show("CxC Contabilización Nota de Crédito del anticipo: " & msgCxcCont, "", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                                        End If
                                                    End If

                                                End If
                                            Else
                                                MessageBox.Show("El Producto " + prodNotAsgCta + vbCrLf + " no tiene Configurado una CveCtaContable. Pre-Factura: " + FolioSeries + CStr(OpId), "Productos", MessageBoxButtons.OK)
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")

                            'Muestra mensaje de que se generaron comprobantes 
                            If AllProdOk And numSeriesTimbradas > 0 Then
                                ' The summary appears only when no product was missing an account
                                ' and something was stamped.
                                Dim msgRes As String = "generado correctamente"
                                Dim msgTipoDoc As String = String.Empty
                                Dim msgEstadoTipoDoc As String = String.Empty
                                If FacturasFueraDePeriodoDeTrabajo Then
                                    msgRes = "Existen facturas que son anterior al Mes y Año en proceso"
                                End If
                                ' msgTipoDoc is filled only for the CFD, CFDI22, CFDI and CFDI32
                                ' settings, with the test-mode warning added when CFDI is not in
                                ' production. For CFDI33 and CFDI40 both texts stay empty and only
                                ' msgRes is shown.
                                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI22 Then
                                    msgTipoDoc = "CFD"
                                ElseIf (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) AndAlso Not gGeneralConfig.CFDIEnProduccion Then
                                    msgTipoDoc = "CFDi"
                                    msgEstadoTipoDoc = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
                                ElseIf (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32) AndAlso gGeneralConfig.CFDIEnProduccion Then
                                    msgTipoDoc = "CFDi"
                                End If

                                ' Events are re-enabled before PerformClick so the grid refresh
                                ' runs with the flag already True, rather than waiting for the
                                ' Finally block.
                                bEnableEvents = True

                                Me.SearchSimpleButton.PerformClick()

                                MessageBox.Show($"{msgTipoDoc} {msgRes}. {msgEstadoTipoDoc}", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If

                        ' The original invoice is saved with the new operation id, so the
                        ' already-re-invoiced check rejects it the next time.
                        If Comprobante IsNot Nothing Then
                            ComprobanteOriginal.OpearationIdRefacturado = OpId
                            oComprobanteBAL.Save(ComprobanteOriginal)
                        End If


                    End If
                Next

            Catch ex As Exception

                ' Any unexpected exception, such as one from a retried stamp or a non-numeric
                ' folio, is shown as a plain message, and the Finally block still cleans up
                ' afterwards.
                MessageBox.Show(ex.Message)

            Finally

                ' The status text is cleared on every exit, including the early ones after
                ' validation messages.
                SetProgramMessage("")

                ' The wait form is closed only when it is showing, because some exits happen
                ' before it was opened.
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                Me.Cursor = Cursors.Default

                bEnableEvents = True

            End Try
        End If
    End Sub

End Class
