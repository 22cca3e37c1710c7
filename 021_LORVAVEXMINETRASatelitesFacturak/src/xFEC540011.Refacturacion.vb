' Implements the ribbon action that reissues one already-stamped income invoice from an earlier
' month in the current month. The handler checks the grid selection and the period, loads the
' original comprobante, and rejects it if it is not an income type, was already reissued, or has
' payments applied. It copies its prefactura into a new operation, then runs the same client,
' product and account checks used for normal invoicing before stamping it. Optionally it posts
' accounting entries and an advance credit note. Finally it records the new operation id on the
' original so it cannot be reissued twice. The shared bEnableEvents flag blocks re-entry while the
' process runs.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Facturak
Imports DevExpress.XtraEditors.Controls
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
#End Region

Partial Public Class xFEC540011
	Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Facturar - Refacturar"

''' <summary>
''' Runs the whole reissue in one pass on the UI thread; every Exit Sub inside the Try still goes
''' through Finally, which hides the wait form, resets the cursor and re-enables events.
''' </summary>
Private Sub RefacturacionBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RefacturacionBarButtonItem.ItemClick
' Declared at method level and only ever set to 1, so once any comprobante is stamped, later
' checks of i > 0 stay true.
Dim i As Integer
	' The handler does nothing while another guarded operation holds the flag; clearing it here
	' blocks re-entry until Finally restores it.
	If bEnableEvents Then
		bEnableEvents = False
		Cursor = Cursors.WaitCursor

		Dim invoiceDate As Date

		Dim iMesActual As Integer = Now.Month
		Dim iAñoActual As Integer = Now.Year
		Dim strProductosAgrupados As String = ""
		Dim bValidaProductos As Boolean = True
		Dim bValidaFecha As Boolean = False
		Dim totalSelectedRecords As Integer = 0

		Try
			Dim dtiInfo As System.Globalization.DateTimeFormatInfo
			' Spanish month names are used so the prompt shows the current month in the UI's
			' language; title casing only capitalises the first letter.
			dtiInfo = New System.Globalization.CultureInfo("es-ES", False).DateTimeFormat
			Dim strMesActual As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(dtiInfo.GetMonthName(DateAndTime.Month(Now)))

			Dim opcion As Integer = MessageBox.Show(String.Format("Se copiará su prefactura y posteriormente se timbrará en el mes actual [{1}],{0}¿Desea continuar con el proceso de refacturación?", vbCrLf, strMesActual), "Pregunta",
													MessageBoxButtons.OKCancel,
													MessageBoxIcon.Question)
			' Cancelling here leaves before the wait form is shown; Finally still resets the flag
			' and cursor.
			If opcion = DialogResult.Cancel Then Exit Sub

			If Not (SplashScreenManager1.IsSplashFormVisible) Then
				SplashScreenManager1.ShowWaitForm()
			End If

			SplashScreenManager1.SetWaitFormDescription("Validando factura seleccionada...")
			SetProgramMessage("Validando Refacturación...")

			Dim clsComprobante As New CLS_ComprobanteInfo
			Dim bllComprobante As New BusinessLayer.CLS_ComprobanteBAL

			Dim num_doc As Integer
			Dim bookId As Integer
			Dim total As Double
			Dim saldo As Double
			Dim uuid As String
			Dim folio As String
			Dim invoice As String
			Dim isCancelledSAT As Boolean
			Dim isCancelled As Boolean

			' Exactly one checked row is required: zero rows exits with a message, and more than
			' one also clears the selection.
			If TempGridCheckMarksSelection.SelectedCount = 0 Then
				MessageBox.Show("No se ha seleccionado ninguna Factura para generar la refacturación.", "Información",
								MessageBoxButtons.OK,
								MessageBoxIcon.Information)
				Exit Sub
			End If

			If TempGridCheckMarksSelection.SelectedCount > 1 Then
				MessageBox.Show(String.Format("Se ha seleccionado más de una Factura,{0}solo se puede Refacturar de una por una.{0}No se realizará ninguna acción.", vbCrLf), "Información",
								MessageBoxButtons.OK,
								MessageBoxIcon.Information)
				TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If

			totalSelectedRecords = TempGridCheckMarksSelection.SelectedCount

			' Rejects the current month or a later month of the current year. For example, in
			' month 3 of the current year, months 3 to 12 are refused and month 2 is accepted; any
			' earlier year passes.
			If GetMesNumber(MonthComboBoxEdit.Text) >= DateAndTime.Month(Now) And Convert.ToInt32(YearSpinEdit.Value) = DateAndTime.Year(Now) Then
				MessageBox.Show(String.Format("Solo se pueden refacturar comprobantes de meses anteriores al mes actual [{0}].", strMesActual), "Información",
								MessageBoxButtons.OK,
								MessageBoxIcon.Information)
				Exit Sub
			End If

			SplashScreenManager1.SetWaitFormDescription("Iniciando proceso de refacturación...")
			SetProgramMessage("Proceso de refacturación iniciado...")

			' totalSelectedRecords is 1 after the checks above, so this loop and the inner one
			' each run a single time.
			For iRow As Integer = 0 To totalSelectedRecords - 1
				num_doc = TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("num_doc")
				bookId = TryCast(TempGridCheckMarksSelection.GetSelectedRow(iRow), DataRowView)("BookId")

				' Row 0 and iRow are the same row here, because only one row can be selected.
				total = Convert.ToDouble(CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Total").ToString))
				saldo = Convert.ToDouble(CDec(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Saldo").ToString))

				uuid = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID").ToString
				folio = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioSeries").ToString
				invoice = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FolioNumber").ToString
				isCancelledSAT = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelledSAT")
				isCancelled = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("IsCancelled")

				clsComprobante.Id = num_doc : clsComprobante.ComprobanteBookId = bookId
				' Reloads the full comprobante using the id and book taken from the grid row; the
				' grid only supplies the keys and summary values.
				clsComprobante = bllComprobante.GetComprobante(clsComprobante)

				invoiceDate = clsComprobante.InvoiceDate
				' This keeps a reference to the loaded original. clsComprobante is later
				' reassigned, not modified, so this variable still points to the original record
				' when it is saved at the end.
				Dim clsComprobanteOriginal As CLS_ComprobanteInfo = clsComprobante

				Dim clsSerieBal As New BusinessLayer.CLS_SerieBAL
				' The series is found from the folio series text, and its operation type decides
				' the CFD type; only Ingreso comprobantes continue.
				Dim clsSerie As CLS_SerieInfo = clsSerieBal.GetSeriesBySerie(folio)
				Dim BllTipoComprobante As New CLS_TipoComprobanteBAL
				Dim InfoTipoComprobante As CLS_TipoComprobanteInfo = BllTipoComprobante.GetTipoComprobante(clsSerie.OperationType)
				If InfoTipoComprobante.TipoCfd <> Facturak.TypeCFD.Ingreso Then
					MessageBox.Show("Solo pueden refacturarse comprobantes de tipo [Ingresos].", "Información",
									MessageBoxButtons.OK,
									MessageBoxIcon.Information)
					Exit Sub
				End If

				' A nonzero value is the id written at the end of a previous successful run, which
				' prevents reissuing the same comprobante twice.
				If clsComprobante.OpearationIdRefacturado > 0 Then
					MessageBox.Show("Este comprobante ya ha sido refacturado.", "Información",
									MessageBoxButtons.OK,
									MessageBoxIcon.Information)
					Exit Sub
				End If

				SplashScreenManager1.SetWaitFormDescription("Validando cancelado de la factura seleccionada...")

				' Continues only when the configured CFD version matches the comprobante's own
				' version (3.3 with CFDI33, 4.0 with CFDI40); otherwise the Else branch skips it
				' with no message.
				If (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 And clsComprobante.Version = "3.3") OrElse
				   (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 And clsComprobante.Version = "4.0") Then

					' Compares to the cent to mean no payments applied. For example, total
					' 1160.004 and saldo 1160.00 both round to 1160.00 and pass, while saldo 500
					' is rejected.
					If Math.Round(total, 2) <> Math.Round(saldo, 2) Then
						MessageBox.Show("Solo pueden refacturarse facturas sin pagos realizados.", "Información",
										MessageBoxButtons.OK,
										MessageBoxIcon.Information)
						Exit Sub
					End If

					SplashScreenManager1.SetWaitFormDescription("Copiando prefactura de la factura seleccionada...")
					SetProgramMessage("Intentando copiar la prefactura de la factura seleccionada...")

					' Copies the original's prefactura into a new operation and returns its id,
					' which identifies the copy for the rest of the process. The original UUID,
					' its invoice date and the literal "04" are passed along with it.
					Dim refacID As Integer = InvoiceFunctions.CopyOperationRefacturacion(totalSelectedRecords, num_doc, bookId, folio, "04", uuid, invoiceDate)

					SplashScreenManager1.SetWaitFormDescription("Timbrando prefactura copiada de la factura seleccionada...")
					SetProgramMessage("Intentando timbrar la prefactura de la factura seleccionada...")

					' The copy is stamped with the current date and time, not the original invoice
					' date.
					Dim dateInvoice As Date = Now()
					Dim result As DialogResult = DialogResult.OK

					Dim TipoComprobante As CLS_TipoComprobanteInfo
					Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL

					Dim cls_Variable_BAL As New CLS_ProjectVariableBAL
					Dim cls_Variable As CLS_ProjectVariableInfo

					' The processing month and year come from project variables, with the current
					' date as fallback. They are used below to reject invoice dates before the
					' first day of that period.
					cls_Variable = cls_Variable_BAL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
					If Not cls_Variable Is Nothing Then
						iMesActual = cls_Variable.NumeroValue
					Else
						iMesActual = Now.Month
					End If

					cls_Variable = cls_Variable_BAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
					If Not cls_Variable Is Nothing Then
						iAñoActual = cls_Variable.NumeroValue
					Else
						iAñoActual = Now.Year
					End If

					'*********************************************
					' Facturemos!!!
					'*********************************************

					SplashScreenManager1.SetWaitFormDescription("Validando folios...")

					Dim clsSeriesBAL As New BusinessLayer.CLS_SerieBAL
					Dim lstSeries As List(Of CLS_SerieInfo) = clsSeriesBAL.GetSeriesComprobantes

					' The folio-exhaustion warning applies only to versions other than CFDI33 and
					' CFDI40.
					If gGeneralConfig.CFDVersion <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso gGeneralConfig.CFDVersion <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
						For Each cls_Serie As CLS_SerieInfo In lstSeries
							Dim cls_SerieTemp As CLS_SerieInfo = clsSeriesBAL.GetSerie(cls_Serie.Id)

							' This gives 90% of the series' last folio. With LastFolio 1000 it is
							' 900, so when NextFolio is 901 the message reports 100 folios left.
							' The warning fires only on that exact folio.
							Dim iPorcentajeFolios As Integer = (cls_SerieTemp.LastFolio * 0.1) * -1 + cls_SerieTemp.LastFolio
							Dim cls_NextFolio = cls_SerieTemp.NextFolio - 1

							If iPorcentajeFolios = cls_NextFolio Then
								MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", cls_SerieTemp.Serie.ToString.Trim, (cls_SerieTemp.LastFolio - iPorcentajeFolios)), "Advertencia",
												MessageBoxButtons.OK,
												MessageBoxIcon.Information)
							End If
						Next
					End If

					Dim ClsRecepcionPagos As New CLS_RecepcionPagos
					ClsRecepcionPagos.ProgramMessageBarStaticItem = ProgramMessageBarStaticItem
					ClsRecepcionPagos.SplashScreenManager1 = SplashScreenManager1

					' result is set to OK above and not changed before this test.
					If result = DialogResult.OK Then
						For i_ActualFactura = 0 To totalSelectedRecords - 1
							' A series marked OmitirFactura is skipped with a message, so nothing
							' is stamped for it.
							If clsSerie.OmitirFactura Then
								MessageBox.Show("Esta serie no está configurada para generar facturas.")
								Continue For
							End If

							TipoComprobante = tipoComprobanteBAL.GetTipoComprobante(clsSerie.OperationType)

							Dim clsOperation As CLS_OperacionInfo
							Dim clsOperationBal As New CLS_OperacionBAL
							' Loads the copied prefactura by its new id, then overwrites both date
							' fields with now and attaches the type found from the series.
							clsOperation = clsOperationBal.GetOperacion(clsSerie, refacID)
							clsOperation.InvoiceDate = dateInvoice
							clsOperation.FechaFactura = dateInvoice
							clsOperation.TipoComprobante = TipoComprobante

							' Example: with processing period month 5, an invoice dated in month 4
							' of that year is skipped. bValidaFecha then switches the final
							' message text.
							If clsOperation.InvoiceDate < New Date(iAñoActual, iMesActual, 1) Then
								bValidaFecha = True
								Continue For
							End If

							Dim cls_Cliente As CLS_ClientInfo
							Dim cls_ClienteBAL As New Client

							' Without a stored client id the client is found by RFC alone;
							' otherwise both RFC and id are used.
							If clsOperation.IDCliente = 0 Then
								cls_Cliente = cls_ClienteBAL.GetClient(clsOperation.Receptor.Rfc)
							Else
								cls_Cliente = cls_ClienteBAL.GetClient(clsOperation.Receptor.Rfc, clsOperation.IDCliente)
							End If

							SplashScreenManager1.SetWaitFormDescription("Validando cliente...")

							' Operations with no detail lines fall through without any message or
							' stamping.
							If clsOperation.Detalle.Count > 0 Then
								Dim bcontabilizaAutomaticamente As Boolean = gGeneralConfig.CxCContabilizaAutomatica

								Dim clsdocConfigura As New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
								clsdocConfigura.SetNumDocto(1)
								' When the general configuration has invoice filtering set to "S"
								' (case-insensitive), the flag is recomputed. String.Compare gives
								' 0 for equal keys and ±1 otherwise, and the integer And with the
								' config flag is nonzero only when the filter key differs from the
								' payment method and automatic accounting is on.
								If String.Compare(clsdocConfigura.dtEnc.Rows(0).Item("FiltraFacturasAPolizas"), "S", True) = 0 Then
									bcontabilizaAutomaticamente = String.Compare(clsdocConfigura.dtEnc.Rows(0).Item("CveFiltroFacturasAPolizas"), clsOperation.MetodoPago, False) And gGeneralConfig.CxCContabilizaAutomatica
								End If

								' Process 0 requires the client to have an accounting key: always
								' under CFDI33, and under CFDI40 only when automatic accounting
								' applies.
								If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
									If (String.IsNullOrEmpty(cls_Cliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
									   (String.IsNullOrEmpty(cls_Cliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso bcontabilizaAutomaticamente) Then
										MessageBox.Show("El Cliente " & cls_Cliente.RFC & " no Tiene una CveCtaContable. Prefactura: " & folio & refacID, "Clientes", MessageBoxButtons.OK)
										Continue For
									End If

									If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
									   (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso bcontabilizaAutomaticamente) Then
										' Returns products that have no configured account. Each
										' detail line's code is matched against that table, with
										' single quotes doubled so the filter expression stays
										' valid.
										Dim dtInvoiceProducts As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta

										For i2 As Integer = 0 To clsOperation.Detalle.Count - 1
											Dim Row() As DataRow = dtInvoiceProducts.Select("Clave='" & clsOperation.Detalle.Item(i2).Identificacion.ToString.Replace("'", "''") & "'")
											If Not IsNothing(Row) AndAlso Row.Length > 0 Then
												' Only the last matching code is kept for the
												' message, and bValidaProductos routes the flow to
												' the product error branch.
												strProductosAgrupados = clsOperation.Detalle.Item(i2).Identificacion.ToString
												bValidaProductos = False
											End If
										Next
									End If
								End If

								' In process 2 the client is looked up again in the DorlaTix
								' catalogue by RFC and trade name, replacing the record found
								' earlier. All later checks use this record.
								If bcontabilizaAutomaticamente = True AndAlso gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
									Dim clsSBAL As New DorlaTix.CLS_ContabilizaBAL
									cls_Cliente = Nothing
									cls_Cliente = clsSBAL.GetClient(clsOperation.Receptor.Rfc, clsOperation.Receptor.NombreComercial)
									If cls_Cliente Is Nothing Then
										MessageBox.Show("El Cliente RFC[" & clsOperation.Receptor.Rfc & "], Nombre comercial [" & clsOperation.Receptor.NombreComercial & "] no existe en Catálogo de Clientes. Prefactura: " & folio & refacID, "Clientes", MessageBoxButtons.OK)
										Continue For
									End If

									'Consideraremos para este punto validar la cuenta del cliente solamente si viene el documento en MXN
									If clsOperation.Moneda = "MXN" Then
										If (String.IsNullOrEmpty(cls_Cliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
										   (String.IsNullOrEmpty(cls_Cliente.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso bcontabilizaAutomaticamente) Then
											MessageBox.Show("El Cliente " & cls_Cliente.RFC & " no Tiene una CveCtaContable. Prefactura: " & folio & refacID, "Clientes", MessageBoxButtons.OK)
											Continue For
										End If
									End If

									'Si el comprobante viene en Dolares revisamos que se encuentre en la equivalencias de Dolares
									If clsOperation.Moneda = "USD" Then
										Dim strTexto As String = clsSBAL.ValidaCuentasConfiguradasDolares(cls_Cliente.RFC, cls_Cliente.NombreComercial)
										If Not String.IsNullOrEmpty(strTexto) Then
											MessageBox.Show("Factura en Dólares. " & strTexto & " Cliente RFC: " & cls_Cliente.RFC & " Prefactura: " & folio & refacID, "Clientes", MessageBoxButtons.OK)
											Continue For
										End If
									End If

									' Problems from every detail line are gathered first, so a
									' single message lists all products that fail, and then the
									' operation is skipped.
									Dim strError As String = ""

									For iActual = 0 To clsOperation.Detalle.Count - 1
										Dim cveServ = clsOperation.Detalle.Item(iActual).Identificacion.ToString.Trim
										Dim returnMessage = clsSBAL.ValidaProductosSin2cuentas(cveServ)
										If Not String.IsNullOrEmpty(returnMessage) Then
											strError &= "Producto: " & cveServ & ". " & returnMessage & " Prefactura: " & folio & refacID & vbCrLf
										End If
									Next

									If Not String.IsNullOrEmpty(strError) Then
										MessageBox.Show(strError, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
										Continue For
									End If
								End If

								' False here means a product without an account was found in
								' process 0; the Else branch reports it.
								If bValidaProductos Then
									SplashScreenManager1.SetWaitFormDescription("Revisando si el cliente usa addenda...")
									' The addenda is chosen by receiver RFC, operation type and
									' order number, and passed to the stamping call.
									Dim clsAddenda As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(clsOperation.Receptor.Rfc, clsOperation.TipoComprobante.TipoOperacion, clsOperation.NumeroOrden)

									' The account check and the payment prompt apply under CFDI33
									' always. Under CFDI40 they apply only to income invoices with
									' method "PUE" when automatic accounting is on.
									If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or
									   (gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 AndAlso clsOperation.TipoComprobante.TipoCfd = Facturak.TypeCFD.Ingreso AndAlso clsOperation.MetodoPago = "PUE" AndAlso bcontabilizaAutomaticamente) Then

										' In process 0 the client's key must exist in the chart of
										' accounts; if it does not, the whole handler ends before
										' stamping.
										If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
											Dim clsCtaC As CLS_CuentaContableInfo
											Dim CuentaC_BAL As New CLS_CuentaContableBAL
											clsCtaC = CuentaC_BAL.GetCuentaInfo(cls_Cliente.CveCtaContable)

											If IsNothing(clsCtaC) Then
												MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", cls_Cliente.CveCtaContable))
												Exit Sub
											End If
										End If

										' Process 2 checks the chart of accounts only for MXN
										' documents, matching the currency rule applied to the
										' client account above.
										If gGeneralConfig.idCxCProcesoDeContabilizacion = 2 Then
											If clsOperation.Moneda = "MXN" Then
												Dim CuentaC_BAL As New CLS_CuentaContableBAL
												Dim clsCtaC As CLS_CuentaContableInfo
												clsCtaC = CuentaC_BAL.GetCuentaInfo(cls_Cliente.CveCtaContable)

												If IsNothing(clsCtaC) Then
													MessageBox.Show(String.Format("La cuenta contable {0} asignada al cliente no exite en el catalogo de cuentas", cls_Cliente.CveCtaContable))
													Exit Sub
												End If
											End If
										End If

										' Answering No ends the handler without stamping. Yes sets
										' GenPago so a payment is generated with the invoice.
										Dim response = MessageBox.Show("Se ha seleccionado el método de pago 'PUE', se generará la FACTURA junto con el PAGO SIN TIMBRAR, ¿Desea continuar?", "Pago", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
										clsOperation.GenPago = IIf(response = DialogResult.Yes, True, False)
										If response = DialogResult.Yes Then
											' With no bank account on the operation, the user must
											' choose one through a temporary ButtonEdit. Leaving
											' it empty ends the handler.
											If String.IsNullOrEmpty(clsOperation.CveCtaContablePago) Then
												Dim Ctas_AjustesEdit As ButtonEdit
												Ctas_AjustesEdit = New ButtonEdit
												ClsRecepcionPagos.AyudaCuentasPago(Ctas_AjustesEdit)
												If Ctas_AjustesEdit.EditValue Is Nothing Then
													MessageBox.Show(String.Format("Debe seleccionar una cuenta de banco para el pago."))
													Exit Sub
												Else
													clsOperation.CveCtaContablePago = CType(Ctas_AjustesEdit.EditValue, String)
												End If
											End If
										Else
											Exit Sub
										End If
									End If

									' Cleared so that the checks after stamping see only the
									' result of this attempt.
									clsComprobante = Nothing
									Try
										SplashScreenManager1.SetWaitFormDescription("Timbrando comprobante...")
										clsComprobante = clsOperationBal.CreateCfdWithLorvavexLibrary2(clsOperation, clsAddenda)
									Catch ex As Exception
										' Only the tax-limit error gets one retry, with
										' m_ErrorLimites set. An exception from the retry reaches
										' the outer Catch, and any other error is shown while
										' clsComprobante stays Nothing.
										If ex.Message.Contains("Traslado no se encuentra entre el limite inferior y superior") Then
											clsOperationBal.m_ErrorLimites = True
											clsComprobante = clsOperationBal.CreateCfdWithLorvavexLibrary2(clsOperation, clsAddenda)
										Else
											MessageBox.Show(ex.Message, "Error",
															MessageBoxButtons.OK,
															MessageBoxIcon.Error)
										End If
									End Try

									If Not clsComprobante Is Nothing Then
										' The two configuration flags choose the print and email
										' arguments; when neither is set, nothing is printed or
										' sent.
										If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then
											If gGeneralConfig.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
												bllComprobante.PrintAndSendByMail(clsComprobante, True, True)
											ElseIf gGeneralConfig.SeEnviaAlGenerar Then
												bllComprobante.PrintAndSendByMail(clsComprobante, False, True)
											ElseIf gGeneralConfig.SeImprimeAlGenerar Then
												bllComprobante.PrintAndSendByMail(clsComprobante, True, False)
											End If
										End If
										i = 1
									End If

									If i > 0 Then
										If bcontabilizaAutomaticamente Then
											SplashScreenManager1.SetWaitFormDescription("Contabilizando comprobante...")

											'Pólizas agrupadas
											If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
												Dim tMensaje As String = ""
												Dim clscontabiliza As New CLS_ContabilizaBAL
												Dim idCliente As Integer = clsSerie.BookId
												Dim folioABuscar As String = clsOperation.FolioNumber
												Dim clsdoc As CLS_Book_Document

												clsdoc = clscontabiliza.ObtenInfoFACTURA(clsSerie.Serie, folioABuscar)

												If New CLS_TipoComprobanteBAL().GetTipoComprobante(clsSerie.OperationType).TipoCfd = Facturak.TypeCFD.Ingreso Then
													tMensaje = clscontabiliza.ContabilizaFactura("F", clsdoc)
													MessageBox.Show("CxC Contabilización Factura: " & tMensaje, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
												End If

												'Pólizas individuales por cada Comprobante
											Else
												Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
													' Process 1 posts nothing here.
													Case 1

													' Process 2 uses the business layer from the
													' namespace checked earlier, reading the folio as an
													' Integer.
													Case 2
														Dim tMensaje2 As String = ""
														Dim clscontabiliza As New DorlaTix.CLS_ContabilizaBAL
														Dim idCliente As Integer = clsSerie.BookId
														Dim folioABuscar As Integer = clsOperation.FolioNumber
														Dim clsdoc As CLS_Book_Document

														clsdoc = clscontabiliza.ObtenInfoFACTURA(clsSerie.Serie, folioABuscar)

														If New CLS_TipoComprobanteBAL().GetTipoComprobante(clsSerie.OperationType).TipoCfd = Facturak.TypeCFD.Ingreso Then
															tMensaje2 = clscontabiliza.ContabilizaFactura("F", clsdoc)
															MessageBox.Show("CxC Contabilización Factura GSM: " & tMensaje2, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
														End If
												End Select
											End If
										End If
									End If

									'************************************************************
									'*** Inicio de Proceso de Notas de Crédito del anticipo
									'************************************************************
									If New CLS_TipoComprobanteBAL().GetTipoComprobante(clsSerie.OperationType).TipoCfd = Facturak.TypeCFD.Ingreso AndAlso clsOperation.TipoRelacionCFDIRelacionado = "07" AndAlso clsComprobante IsNot Nothing Then
										Dim facturac_bll As New CLS_DocumentoRelacionBAL
										Dim infoNotaCredito As New CLS_OperacionInfo
										facturac_bll.SetEstatusRelacion(clsComprobante, True)

										infoNotaCredito = facturac_bll.CreateNotaByComprobante(clsComprobante)
										If Not IsNothing(infoNotaCredito) Then
											Dim clsAddendaNC As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(infoNotaCredito.Receptor.Rfc, infoNotaCredito.TipoComprobante.TipoOperacion, infoNotaCredito.NumeroOrden)

											' The credit note is stamped with its own addenda and
											' follows the same print and email rules as the
											' invoice.
											Dim clsComprobanteAnticipo As CLS_ComprobanteInfo = clsOperationBal.CreateCfdWithLorvavexLibrary2(infoNotaCredito, clsAddendaNC)

											If Not clsComprobanteAnticipo Is Nothing Then
												If gGeneralConfig.SeEnviaAlGenerar Or gGeneralConfig.SeImprimeAlGenerar Then
													If gGeneralConfig.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
														bllComprobante.PrintAndSendByMail(clsComprobanteAnticipo, True, True)
													ElseIf gGeneralConfig.SeEnviaAlGenerar Then
														bllComprobante.PrintAndSendByMail(clsComprobanteAnticipo, False, True)
													ElseIf gGeneralConfig.SeImprimeAlGenerar Then
														bllComprobante.PrintAndSendByMail(clsComprobanteAnticipo, True, False)
													End If
												End If

												i = 1
											End If

											' Posting of the note depends only on the note being
											' created and on the accounting flag, not on its
											' stamping result. It looks up the note's folio under
											' the invoice series and posts with type "N".
											If bcontabilizaAutomaticamente Then
												Dim tMensaje As String = ""
												Dim clscontabiliza As New CLS_ContabilizaBAL
												Dim idCliente As Integer = infoNotaCredito.Serie.BookId
												Dim folioABuscar As Integer = infoNotaCredito.FolioNumber
												Dim clsdoc As CLS_Book_Document

												clsdoc = clscontabiliza.ObtenInfoFACTURA(clsSerie.Serie, folioABuscar)

												tMensaje = clscontabiliza.ContabilizaNotaDeCredito("N", clsdoc, Nothing, "")
												MessageBox.Show("CxC Contabilización Nota de Crédito del anticipo: " & tMensaje, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
											End If
										End If
									End If
								Else
									MessageBox.Show("El Producto " & strProductosAgrupados & vbCrLf & " no tiene Configurado una CveCtaContable. Pre-Factura: " & folio & refacID, "Productos", MessageBoxButtons.OK)
									Continue For
								End If
							End If
						Next
					End If

					SplashScreenManager1.SetWaitFormDescription("Terminando proceso...")

					' The summary appears only when no product was missing an account and
					' something was stamped. Its text depends on the CFD version, and for CFDI33
					' and CFDI40 the version prefix stays empty.
					If bValidaProductos = True And i > 0 Then
						Dim strMensaje As String = "generado correctamente"
						Dim strMensaje2 As String = String.Empty
						Dim strMensaje3 As String = String.Empty

						If bValidaFecha Then strMensaje = "Existen facturas que son anterior al Mes y Año en proceso"

						If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI22 OrElse gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD Then
							strMensaje2 = "CFD"
						ElseIf gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Then
							' In test mode the production branch below is skipped and the message
							' warns that the document has no validity.
							If Not gGeneralConfig.CFDIEnProduccion Then
								strMensaje2 = "CFDi"
								strMensaje3 = "ESTE DOCUMENTO NO TIENE VALIDEZ PORQUE SE GENERÓ EN MODO DE PRUEBAS."
								GoTo labelEndProcess
							End If
						End If

						If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Then
							If gGeneralConfig.CFDIEnProduccion Then
								strMensaje2 = "CFDi"
							End If
						End If
labelEndProcess:
						' Events are re-enabled before the search button is clicked in code, so
						' that click runs with events enabled.
						bEnableEvents = True
						SearchSimpleButton.PerformClick()
						MessageBox.Show(String.Format("{0} {1}. {2}", strMensaje2, strMensaje, strMensaje3), "Presione el boton para continuar",
										MessageBoxButtons.OK,
										MessageBoxIcon.Information)
					End If

					If clsComprobante IsNot Nothing Then
						' Writes the new operation id onto the original record and saves it. This
						' is the value the check near the start reads to refuse a second reissue.
						clsComprobanteOriginal.OpearationIdRefacturado = refacID

						bllComprobante.Save(clsComprobanteOriginal, Date.MinValue)
					End If
				Else
					' A comprobante whose version does not match the configured CFD version is
					' skipped without a message.
					Continue For
				End If

			Next

		Catch ex As Exception
			' Any exception not handled above, including one from the stamping retry, is shown as
			' a message and ends the process.
			MessageBox.Show(ex.Message)
		Finally
			' Runs after every exit path, including each Exit Sub above, so the wait form, cursor
			' and events flag always return to idle.
			SetProgramMessage("")
			If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
			Cursor = Cursors.Default
			bEnableEvents = True
		End Try
	End If

End Sub
#End Region

End Class
