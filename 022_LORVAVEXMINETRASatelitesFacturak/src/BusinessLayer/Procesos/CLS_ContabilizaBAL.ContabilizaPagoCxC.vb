' Posts a customer receivable payment as one accounting entry. ContabilizaPagoCxC reads the
' general configuration and picks the entry date and folio. It then collects the entry lines in a
' list: a bank debit, a client credit per invoice row, and optional VAT, exchange-difference and
' memorandum-account lines. It saves the list in one call and returns the folio. The two private
' builders at the end each produce one entry line and decide its debit/credit side from the
' cancellation flag and the amount's sign. ObtenIdCapturaDePoliza supplies the capture id that
' every line carries.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer.Procesos

    Partial Public Class CLS_ContabilizaBAL
        ''' <summary>
        ''' Any exception before the final Save leaves PolizaList unsaved, so a validation failure
        ''' partway through posts no lines. The returned value is the folio shared by every line of
        ''' the entry.
        ''' </summary>
        Public Function ContabilizaPagoCxC(CveCtaCliente As String, MontoPagoTotal As Double, Moneda As String, CveCtaBanco As String, _
            FechaPago As Date, eFacturasPagar_DataSet As eBook.BusinessLayer.CLS_BookDataset, _
            Optional EsCancelacion As Boolean = False, Optional fechaTimbrado As DateTime = Nothing) As Integer


            ' Starts at 2 because the first bank line is built with NumMovimiento 0, which the
            ' builder turns into 1. Client, income and memorandum lines then take 2, 3, 4… in the
            ' order they are added.
            Dim DetalleLineaPoliza As Integer = 2
            '--
            '------ 1) Genera la poliza contable con folio siguiente del año-mes de proceso
            Try

                Dim PolizaList As New List(Of eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo)

                ' Read before the folio lookup because the folio is requested per capture id as
                ' well as per year and month.
                Dim IdCapturaPoliza As Integer = ObtenIdCapturaDePoliza()
                CargaMesAñoProceso()

                ' Document 1 of the eConfigGral book holds the flags and account keys read
                ' throughout the method, always from its first header row.
                Dim ConfigGral_Book As New eBook.BusinessLayer.CLS_Book_Document(New eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                ConfigGral_Book.SetNumDocto(1)

                If (Not ConfigGral_Book.dtEnc Is Nothing) AndAlso ConfigGral_Book.dtEnc.Rows.Count > 0 Then
                Else
                    Throw New Exception("No pude encontrar el documento [1] del book eConfigGral.")
                End If
                '--
                Dim polizaBAL As eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL = _
                New eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL With {.ConnectionString = Me.ConnectionString}

                Dim tempfechaPoliza As Date
                ' The entry date is the payment date when the payment and the stamping fall in the
                ' same month of the same year (a missing stamping date counts as the payment
                ' date), when this is a cancellation, or when the stamping falls
                ' within five days after the payment month ends. Otherwise the stamping date is
                ' used. DateSerial with day 0 gives the last day of the previous month: for a
                ' payment on 30 Mar, DateSerial(y, 4, 0) is 31 Mar. A stamping on 4 Apr (not after
                ' 5 Apr) keeps 30 Mar, while a stamping on 10 Apr moves the entry to 10 Apr.
                If fechaTimbrado = Nothing Then fechaTimbrado = FechaPago
                If (Month(FechaPago) = Month(fechaTimbrado) And Year(FechaPago) = Year(fechaTimbrado)) Or EsCancelacion = True Or (fechaTimbrado > DateSerial(Year(FechaPago), Month(FechaPago) + 1, 0) And fechaTimbrado <= DateSerial(Year(FechaPago), Month(FechaPago) + 1, 0).AddDays(5)) Then
                    tempfechaPoliza = FechaPago
                Else
                    tempfechaPoliza = fechaTimbrado
                End If

                ' The folio follows the year and month of the chosen entry date, not necessarily
                ' the payment date, so a late stamping can draw a folio from the following month's
                ' series. A result of 0 is rejected below.
                Dim FolioPoliza As Long = polizaBAL.GetNextFolio_Serie_AnioMesProceso(Year(tempfechaPoliza), Month(tempfechaPoliza), IdCapturaPoliza)

                ' --- Se obtiene de manera directa la paridad del XML
                Dim Paridad As Double = IIf(String.IsNullOrEmpty(eFacturasPagar_DataSet.HeaderTable.Rows(0)("Paridad").ToString.Trim), 0, eFacturasPagar_DataSet.HeaderTable.Rows(0)("Paridad"))
                ' The dollar accounts are checked up front, before any line is built, but only
                ' when dollar entries are enabled and the payment currency is not MXN
                ' (case-insensitive).
                If String.Compare(ConfigGral_Book.dtEnc.Rows(0)("FacturasAPolizasDolares").ToString.Trim, "S", True) = 0 Then
                    'Se valida las cuentasy antes de procesar las bases de datos
                    If String.Compare(Moneda, "MXN", True) <> 0 Then
                        If String.IsNullOrEmpty(ConfigGral_Book.dtEnc.Rows(0)("CveCtaDolaresComplem")) Then
                            Throw New Exception("La Factura tiene Moneda Dólares, y se configuró asiento contable pero Cuenta Complementaria no está en el book 'eConfigGral'")
                        End If
                        If String.IsNullOrEmpty(ConfigGral_Book.dtEnc.Rows(0)("CveCtaUtilidadPerdidaDolares")) Then
                            Throw New Exception("La Factura tiene Moneda Dólares, y se configuró asiento contable pero Cuenta Utilidad/Perdida no está en el book 'eConfigGral'")
                        End If
                    End If
                Else

                End If

                '----
                If FolioPoliza = 0 Then
                    Throw New Exception("No se pudo obtener siguiente Folio de Póliza a utilizar")
                End If

                'Se otiene la informacion de la FACTURA
                Dim NumFactura As String = eFacturasPagar_DataSet.HeaderTable.Rows(0)("NumReferencia")
                Dim SerieFactura As String = eFacturasPagar_DataSet.HeaderTable.Rows(0)("SerieReferencia").ToString.Trim()
                ' The first row's invoice data feeds the COPA lookup for the bank line. It is
                ' fetched again per row inside the loop.
                Dim InfoFactura As eBook.BusinessLayer.CLS_Book_Document = ObtenInfoFACTURA(SerieFactura, NumFactura)

                '-----------   PROCESO COPAL --------------------
                'Se obtiene el departamento y servicio correcto para las polizas contables.
                '----obtener los datos del COPA.
                Dim NewCopa As New Aldevia.CLS_ContabilizaBAL
                ' These stay empty unless the COPA branch runs. Empty values reach the builders,
                ' which then use department 50.
                Dim DeptoContableCopa As String = ""
                Dim ClasificacionAContableCopa As String = ""
                Dim ServicioCopa_PagoProvedor As String = ""
                Dim DeptoContableCopa_PagoProveedor As String = ""

                ' COPA data is used only when the header carries CopaConceptoSer and
                ' ProcesoAldevia() is true. Otherwise the department stays empty, and the line
                ' builders fall back to department 50.
                If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                    NewCopa.ObtenInfoFACTURA(InfoFactura)
                    DeptoContableCopa = NewCopa.ObtenDeptoContable(NewCopa.DepartamentoFactura)
                    If DeptoContableCopa.ToString.Trim = "" Then
                        DeptoContableCopa = NewCopa.ObtenDeptoVacio(SerieFactura)
                    End If
                    ' The payment-side copies are taken before the loop, so the per-invoice loop
                    ' can overwrite DeptoContableCopa and ClasificacionAContableCopa without
                    ' changing what the memorandum bank and client lines receive.
                    DeptoContableCopa_PagoProveedor = DeptoContableCopa
                    ClasificacionAContableCopa = NewCopa.ServicioFactura
                    ' A service of "" or "." counts as missing and falls back to the series
                    ' default.
                    If ClasificacionAContableCopa.ToString.Trim = "" Or ClasificacionAContableCopa.ToString.Trim = "." Then
                        ClasificacionAContableCopa = NewCopa.ObtenServicioVacio(SerieFactura)
                    End If

                    ServicioCopa_PagoProvedor = ClasificacionAContableCopa
                End If
                '-----------------
                '---obtener el tipo de cambio si la moneda actual es diferente que pesos
                If String.Compare(Moneda, "MXN", True) <> 0 Then
                    ' Converts the payment to pesos with the header rate. For example, 100 in USD
                    ' at Paridad 17.5 becomes 1750. Later uses of MontoPagoTotal (complement and
                    ' memorandum lines) see the converted value.
                    MontoPagoTotal = MontoPagoTotal * Paridad
                End If
                PolizaList.Add(InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco, MontoPagoTotal, NumFactura, tempfechaPoliza, IdCapturaPoliza, FolioPoliza, EsCancelacion, ClasificacionAContableCopa, DeptoContableCopa, 0))

                '-----------------
                '--- Aplica el pago a la o las facturas de la misma Cuenta del Cliente y por el importe aplicado del Pago
                '    Los lleva todos a la misma Poliza de cargo a Banco; Por lo tanto, es acumulado por Banco por la suma de importes aplicados a las fcturas del Cliente

                For Each drowFactura As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                    Dim SerieFactura2 As String = drowFactura("SerieReferencia")
                    Dim NumFactura2 As String = drowFactura("NumReferencia")
                    Dim Credito As Double
                    ' A null Credito counts as 0, which still produces a zero-amount client credit
                    ' line.
                    Credito = IIf(IsDBNull(drowFactura("Credito")), 0, drowFactura("Credito"))

                    Dim Moneda2 As String = drowFactura("Moneda").ToString.Trim()

                    Dim MontoImpuestoTraslado As Decimal
                    MontoImpuestoTraslado = CDec(drowFactura("MontoXML"))

                    Dim CreditoAplicado As Decimal
                    ' For non-MXN rows, the applied credit is multiplied by the row's MontoXML
                    ' value. With Credito 100 and MontoXML 17.2, CreditoAplicado is 1720.
                    CreditoAplicado = CDec(Credito)
                    '---obtener el tipo de cambio si la moneda actual es diferente que pesos
                    If Not String.IsNullOrEmpty(Moneda2) AndAlso String.Compare(Moneda2, "MXN", True) <> 0 Then
                        CreditoAplicado = CreditoAplicado * MontoImpuestoTraslado
                    End If

                    '----obtener los datos del COPA.
                    InfoFactura = ObtenInfoFACTURA(SerieFactura2, NumFactura2)
                    If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                        NewCopa.ObtenInfoFACTURA(InfoFactura)
                        DeptoContableCopa = NewCopa.ObtenDeptoContable(NewCopa.DepartamentoFactura)
                        If DeptoContableCopa.ToString.Trim = "" Then
                            DeptoContableCopa = NewCopa.ObtenDeptoVacio(SerieFactura2)
                        End If
                        ClasificacionAContableCopa = NewCopa.ServicioFactura
                        If ClasificacionAContableCopa.ToString.Trim = "" Or ClasificacionAContableCopa.ToString.Trim = "." Then
                            ClasificacionAContableCopa = NewCopa.ObtenServicioVacio(SerieFactura2)
                        End If
                    End If

                    ' One client credit per invoice, tagged with its UUID, currency and the header
                    ' rate. The line counter advances only here among the loop's lines.
                    PolizaList.Add(InsertaPagoFacturaCxC_CreditoCLIENTE(drowFactura("UUIDxml").ToString.Trim(), drowFactura("CveCtaContable").ToString.Trim, NumFactura2, CreditoAplicado, NumFactura, SerieFactura2, Moneda2, Paridad, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, ClasificacionAContableCopa, DeptoContableCopa, DetalleLineaPoliza))
                    DetalleLineaPoliza += 1

                    '
                    '------------ 3) Verificar impuestos trasladados de la factura, y si tiene, genera Cargo/Abono para la cuenta de IVA por trasladar
                    '               Los lleva a la misma Poliza
                    Dim AfectaIVAenChequesCxPConf As String = ""
                    ' The flag is read only when the field is neither Nothing nor DBNull, so a
                    ' missing setting leaves the empty string.
                    If ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenChequesCxP") IsNot Nothing AndAlso ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenChequesCxP") IsNot DBNull.Value Then AfectaIVAenChequesCxPConf = ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenChequesCxP")
                    If String.IsNullOrWhiteSpace(AfectaIVAenChequesCxPConf) AndAlso String.Compare(AfectaIVAenChequesCxPConf.ToString().Trim(), "S", True) = 0 Then


                        '===============  17 de nov de 2012 (px cambio) ===========================================================================
                        Dim IvaTrasladado As Double = 0
                        If IvaTrasladado > 0 Then
                            'Cargo a IVA Por-Trasladar
                            PolizaList.Add(InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumFactura2, IvaTrasladado, ConfigGral_Book.dtEnc.Rows(0)("CveCtaIva16").ToString.Trim, NumFactura, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, "50"))

                            'Credito a Iva Trasladado
                            PolizaList.Add(InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumFactura2, IvaTrasladado, ConfigGral_Book.dtEnc.Rows(0)("CveCtaIvaTrasladado16").ToString.Trim, NumFactura, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, SerieFactura2, EsCancelacion))
                        End If
                        '--------------------------------------------------------------------------------------------------------

                    End If

                    '------------ 3b) Verificar impuestos trasladados de la factura, y si tiene, y configuracion contable, genera pagos de iVA al banco.
                    Dim AfectaIVAenPagosCxC As String = ""
                    If ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenPagosCxC") IsNot Nothing AndAlso ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenPagosCxC") IsNot DBNull.Value Then AfectaIVAenPagosCxC = ConfigGral_Book.dtEnc.Rows(0)("AfectaIVAenPagosCxC")
                    ' The VAT lines are added only when AfectaIVAenPagosCxC is "S", ignoring case.
                    If Not String.IsNullOrWhiteSpace(AfectaIVAenPagosCxC) AndAlso String.Compare(AfectaIVAenPagosCxC.ToString().Trim(), "S", True) = 0 Then
                        Dim total As Double = ObtenTotalFactura(InfoFactura)
                        Dim iva_trasladado As Double = ObtenIvaFactura(InfoFactura)
                        ' The VAT share equals the portion of the invoice total this payment
                        ' covers, capped at 1 by Math.Max. For total 1160, applied 580 and VAT
                        ' 160, proporcion is 0.5 and 80 is moved. If both total and applied are 0,
                        ' the Double division gives NaN, which fails the > 0 test, so no VAT lines
                        ' are added.
                        Dim proporcion As Double = (CDbl(CreditoAplicado) / Math.Max(total, CDbl(CreditoAplicado)))
                        Dim aplicable As Double = iva_trasladado * proporcion
                        ' The VAT debit and credit pair uses the same amount, so the pair nets to
                        ' zero within the entry. Department 50 is fixed for the debit.
                        If aplicable > 0 Then
                            'Cargo a IVA Por-Trasladar
                            PolizaList.Add(InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumFactura2, aplicable, ConfigGral_Book.dtEnc.Rows(0)("CveCtaIva16"), NumFactura, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, "50"))

                            'Credito a Iva Trasladado
                            PolizaList.Add(InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumFactura2, aplicable, ConfigGral_Book.dtEnc.Rows(0)("CveCtaIvaTrasladado16"), NumFactura, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, SerieFactura2, EsCancelacion))
                        End If
                    End If

                    '-------------   4) Manejo de complementaria en cuenta en dólares páso abajo ----------------------------------
                    Dim Facturas2PolizasDolares As String = ""
                    If ConfigGral_Book.dtEnc.Rows(0)("FacturasAPolizasDolares") IsNot Nothing AndAlso ConfigGral_Book.dtEnc.Rows(0)("FacturasAPolizasDolares") IsNot DBNull.Value Then Facturas2PolizasDolares = ConfigGral_Book.dtEnc.Rows(0)("FacturasAPolizasDolares")
                    ' When dollar entries are enabled, non-MXN invoices get a
                    ' complementary-account line plus an exchange gain/loss line. Otherwise the
                    ' simpler branch below may add only the gain/loss line.
                    If Not String.IsNullOrWhiteSpace(Facturas2PolizasDolares) AndAlso String.Compare(Facturas2PolizasDolares, "S", True) = 0 Then
                        If Not String.IsNullOrEmpty(Moneda2) AndAlso String.Compare(Moneda2, "MXN", True) <> 0 Then

                            ' Aquí se genera la Factura/Contrarecibo complementaria en Dólares en POLIZA1, con saldo principal en Dólares
                            Dim montoComplementaria_D As Double = MontoPagoTotal - CDbl(CreditoAplicado) - (CDbl(CreditoAplicado) * (Paridad - CDbl(MontoImpuestoTraslado)))

                            PolizaList.Add(InsertaPagoFacturaCxC_ComplementariaDolares(ConfigGral_Book.dtEnc.Rows(0)("CveCtaDolaresComplem"), NumFactura2, montoComplementaria_D, NumFactura, SerieFactura2, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion))

                            ' se calcula la diferencia por cambio de tipo de cambio
                            Dim DifCambio As Double = CDbl(CreditoAplicado) * (Paridad - CDbl(MontoImpuestoTraslado))

                            ' Se genera a poliza la Utilidad/Perdida Cambiaria
                            PolizaList.Add(InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(ConfigGral_Book.dtEnc.Rows(0)("CveCtaUtilidadPerdidaDolares"), ConfigGral_Book.dtEnc.Rows(0)("CveCtaPerdidaUSD"), NumFactura2, DifCambio, NumFactura, SerieFactura2, Moneda2, Paridad, drowFactura("UUIDxml").ToString.Trim(), tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion))
                        End If
                    Else
                        If Not String.IsNullOrEmpty(Moneda2) AndAlso String.Compare(Moneda2, "MXN", True) <> 0 Then

                            ' Differences of 0.05 or less between the header rate and the row's
                            ' MontoXML produce no gain/loss line. For example, 17.50 against 17.47
                            ' is skipped.
                            If Math.Abs(Paridad - CDbl(MontoImpuestoTraslado)) > 0.05 Then
                                ' Pesos at the header rate minus the applied credit. With Credito
                                ' 100, Paridad 18 and MontoXML 17.5, 1800 − 1750 gives 50.
                                Dim DifCambio As Decimal = CDec(Credito * Paridad)
                                Dim Total2PolizasDolares As Decimal = (DifCambio - CreditoAplicado)
                                PolizaList.Add(InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(ConfigGral_Book.dtEnc.Rows(0)("CveCtaUtilidadUSD"), ConfigGral_Book.dtEnc.Rows(0)("CveCtaPerdidaUSD"), NumFactura2, (Total2PolizasDolares), NumFactura, SerieFactura2, Moneda2, Paridad, drowFactura("UUIDxml").ToString.Trim(), tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion))
                            End If
                        End If
                    End If

                Next

                Dim modalidadTraslado_Poliza As String = ""
                If ConfigGral_Book.dtEnc.Rows(0)("CxCContabilizaCtasOrden") IsNot Nothing AndAlso ConfigGral_Book.dtEnc.Rows(0)("CxCContabilizaCtasOrden") IsNot DBNull.Value Then modalidadTraslado_Poliza = ConfigGral_Book.dtEnc.Rows(0)("CxCContabilizaCtasOrden")
                ' Memorandum-account (cuentas de orden) lines are added only when
                ' CxCContabilizaCtasOrden is "S". They require CtaDevengarOrden, or the whole
                ' posting is aborted.
                If Not String.IsNullOrWhiteSpace(modalidadTraslado_Poliza) AndAlso String.Compare(modalidadTraslado_Poliza, "S", True) = 0 Then
                    With ConfigGral_Book.dtEnc.Rows(0)

                        '---- validar que se hayan capturado las cuentas. '
                        If Not IsDBNull(.Item("CtaDevengarOrden")) Then
                            '--- generacion de los cargos en cta. de cuentas de orden.
                            PolizaList.Add(InsertaPagoFacturaCxC_CargoCtaDevengarOrden(.Item("CtaDevengarOrden"), MontoPagoTotal, NumFactura, SerieFactura, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, ServicioCopa_PagoProvedor, DetalleLineaPoliza))
                            ' The deferred-income debit takes the next line number after the last
                            ' invoice credit, and uses the whole converted payment.
                            DetalleLineaPoliza += 1

                            '------ GUARDAR COMPROBANTE SIN disminuir el saldo de la cta. por devengar 
                            Dim CBAL As New eBook.BusinessLayer.Facturak.CLS_ComprobanteBAL
                            ' Every header row must carry both CveBusqueda1 and CveBusqueda2. One
                            ' row without them throws and cancels the entire entry.
                            For Each drowFactura As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                                If Not IsDBNull(drowFactura("CveBusqueda1")) AndAlso Not IsDBNull(drowFactura("CveBusqueda2")) Then

                                    Dim SerieFactura2 As String = drowFactura("SerieReferencia")
                                    Dim NumFactura2 As String = drowFactura("NumReferencia")
                                    Dim Credito As Double
                                    Credito = IIf(IsDBNull(drowFactura("Credito")), 0, drowFactura("Credito"))

                                    Dim Moneda2 As String = drowFactura("Moneda").ToString.Trim()
                                    Dim MontoImpuestoTraslado As Decimal
                                    MontoImpuestoTraslado = CDec(drowFactura("MontoXML"))
                                    ' These keys are converted to Integer, so non-numeric values
                                    ' throw at this point.
                                    Dim CveBusqueda1 As Integer = drowFactura("CveBusqueda1")
                                    Dim CveBusqueda2 As Integer = drowFactura("CveBusqueda2")
                                    Dim CreditoAplicado As Decimal
                                    CreditoAplicado = CDec(Credito)
                                    '---obtener el tipo de cambio si la moneda actual es diferente que pesos
                                    If Not String.IsNullOrEmpty(Moneda2) AndAlso String.Compare(Moneda2, "MXN", True) <> 0 Then
                                        ' Same conversion as in the first loop: a non-MXN applied
                                        ' credit is multiplied by the row's MontoXML.
                                        CreditoAplicado = CreditoAplicado * MontoImpuestoTraslado
                                    End If

                                    If InfoFactura.dtDet IsNot Nothing AndAlso InfoFactura.dtDet.Rows.Count > 0 Then
                                        ' One income line is added per detail row of InfoFactura.
                                        ' The same CreditoAplicado amount is passed for each of
                                        ' them, and each gets its own line number.
                                        For Each drowDetFactura As DataRow In InfoFactura.dtDet.Rows
                                            '---agregar servicio 

                                            If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") Then
                                                Dim ServicioCopa As String = drowDetFactura("ClaveProducto").ToString.Trim
                                                '----obtener los datos del COPA.
                                                If DeptoContableCopa.ToString.Trim = "" Then
                                                    DeptoContableCopa = NewCopa.ObtenDeptoVacio(SerieFactura2)
                                                End If
                                                ClasificacionAContableCopa = ServicioCopa
                                                If ClasificacionAContableCopa.ToString.Trim = "" Or ClasificacionAContableCopa.ToString.Trim = "." Then
                                                    ClasificacionAContableCopa = NewCopa.ObtenServicioVacio(SerieFactura2)
                                                End If
                                            End If
                                            PolizaList.Add(InsertaPagoFacturaCxC_CreditoIngresoORDEN(drowFactura("UUIDxml").ToString.Trim(), drowDetFactura("ClaveProducto").ToString.Trim(), NumFactura2, CreditoAplicado, NumFactura, SerieFactura2, Moneda2, Paridad, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, CveBusqueda1, ClasificacionAContableCopa, DeptoContableCopa, DetalleLineaPoliza))
                                            DetalleLineaPoliza += 1

                                        Next
                                    End If
                                Else
                                    Throw New Exception("ContabilizaPagoCxC: No se logro capturar los ingresos a la poliza de la cuenta por devengar.")
                                End If
                            Next

                            '--- generacion de los creditos en cta. de clientes.
                            PolizaList.Add(InsertaPagoFacturaCxC_CargoBANCO(.Item("CtaBancoOrden"), MontoPagoTotal, NumFactura, tempfechaPoliza, IdCapturaPoliza, FolioPoliza, EsCancelacion, ServicioCopa_PagoProvedor, "", DetalleLineaPoliza))
                            DetalleLineaPoliza += 1

                            ' The closing memorandum client credit uses the invoice number both as
                            ' reference and as header number, with empty UUID and currency. It
                            ' takes the current counter value without advancing it, as it is the
                            ' last line.
                            PolizaList.Add(InsertaPagoFacturaCxC_CreditoCLIENTE("", .Item("CtaClienteOrden"), NumFactura, MontoPagoTotal, NumFactura, SerieFactura, "", Paridad, tempfechaPoliza, FolioPoliza, IdCapturaPoliza, EsCancelacion, ServicioCopa_PagoProvedor, "", DetalleLineaPoliza))

                        Else
                            Throw New Exception("ContabilizaPagoCxC: No se encontró una cuenta por devengar, favor de declarar el la configuracion general del sinf.")
                        End If

                    End With
                End If

                '------------- Guarda la poliza a fisco con la informacion de la Factura
                '---- guarda o elimina las cuentas por pagar segun corresponda.
                Dim polizaBAL_Cbr As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                ' All lines are persisted together in one call. Nothing is written to the ledger
                ' before this point.
                polizaBAL_Cbr.Save(PolizaList, Nothing)
                'Se llena las variables de salida
                Return FolioPoliza

            Catch ex As Exception
                Throw ex
            End Try

        End Function


        '--- Obtiene el Id Captura de la poliza contable para el pago de facturas en moneda Nacional a la CxC
        Protected Function ObtenIdCapturaDePoliza() As Integer

            ' Returns the id of the capture configuration registered under "PolizaCxC". When the
            ' lookup gives Nothing, the function ends without Return, and VB yields 0 for an
            ' Integer.
            Try
                Dim poliza As New eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo
                Dim PolizaBAl As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                poliza = PolizaBAl.GetCapturaPolizaCxC_CxP("PolizaCxC")
                If poliza IsNot Nothing Then
                    Return poliza.Id
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Builds the bank line. A cancellation always credits the amount as passed. A normal
        ''' negative amount becomes a credit of its absolute value (−500 gives Credito 500), and a
        ''' positive one becomes a debit.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco As String, MontoPagoTotal As Double, _
                                                           NumFacturaEncPol As String, FechaPoliza As Date, _
                                                           IdCapturaPoliza As Integer, FolioPoliza As Long, _
                                                           Optional EsCancelacion As Boolean = False, _
                                                           Optional ConceptoServicio As String = "", _
                                                           Optional CveDepartamentoContable As String = "", _
                                                           Optional NumMovimiento As Integer = 0) As eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Try
                Dim PolizaRec As New eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
                '--- Cargo a Banco
                With PolizaRec
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"
                    If EsCancelacion = True Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaBanco
                    ' A blank department falls back to "50", which is how empty COPA departments
                    ' reach the ledger.
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0
                    Dim CtaBancoBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                    ' The account description is looked up live for each line built. The key is
                    ' used as given.
                    Dim CtaBancoInfo As eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = CtaBancoBAL.GetCuentaInfo(CveCtaBanco)
                    .DescripCuenta = CtaBancoInfo.Descripcion

                    .ReferenciaMovto = "BANCO PAGO DE CLIENTE CXC"
                    If EsCancelacion = True Then
                        .ReferenciaMovto = "CANC BANCO PAGO DE CLIENTE CXC"
                    End If
                    .FechaPoliza = FechaPoliza
                    If EsCancelacion = True Then
                        ' Cancellations are dated today, whatever entry date was computed by the
                        ' caller.
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaPoliza
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ConceptoServicio
                    If EsCancelacion = True Then
                        .Cargo = 0
                        .Credito = MontoPagoTotal
                    Else
                        If (MontoPagoTotal) < 0 Then
                            .Cargo = 0
                            .Credito = MontoPagoTotal * -1
                        Else
                            .Cargo = MontoPagoTotal
                            .Credito = 0
                        End If
                    End If
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    ' Period fields come from the FechaPoliza argument, not the line's date, so a
                    ' cancellation dated today still carries the month and year of the computed
                    ' entry date.
                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)
                End With
                Return PolizaRec
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Builds one client line, the mirror of the bank line. A cancellation debits the amount as
        ''' passed, a normal negative amount debits its absolute value, and a positive amount is
        ''' credited.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CreditoCLIENTE(UUIDxml As String, CveCtaCliente As String, NumFactura As String, CantidadAbonar As Double, _
                                                           NumFacturaEncPol As String, SerieFactura As String, Moneda As String, Paridad As Double, FechaPoliza As Date, _
                                                           FolioPoliza As Long, IdCapturaContable As Integer, Optional EsCancelacion As Boolean = False, _
                                                           Optional ConceptoServicio As String = "", Optional CveDepartamentoContable As String = "", _
                                                           Optional NumMovimiento As Integer = 0) As eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Try
                Dim PolizaRec As New eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo

                'Crédito una por una a cada Factura por CxC del Cliente, marcadas como pagos
                With PolizaRec
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"
                    If EsCancelacion = True Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaCliente
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0
                    Dim CtaBancoBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                    Dim CtaBancoInfo As eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = CtaBancoBAL.GetCuentaInfo(CveCtaCliente)
                    .DescripCuenta = CtaBancoInfo.Descripcion
                    ' The reference joins series and number with no separator. Series "A", number
                    ' "123" and account "1105" give "PAGO DE CLIENTE A FACTURA/A123 #Cuenta
                    ' Cliente:: 1105".
                    .ReferenciaMovto = "PAGO DE CLIENTE A FACTURA/" & SerieFactura & NumFactura & " #Cuenta Cliente:: " & CveCtaCliente
                    If EsCancelacion = True Then
                        .ReferenciaMovto = "CANC PAGO DE CLIENTE A FACTURA/" & SerieFactura & NumFactura & " #Cuenta Cliente:: " & CveCtaCliente
                    End If
                    .FechaPoliza = FechaPoliza
                    If EsCancelacion = True Then
                        ' As with the bank line, a cancellation replaces the date with today while
                        ' the period fields below still use the argument.
                        .FechaPoliza = Now.Date
                    End If
                    .FechaMovto = Now
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ConceptoServicio
                    If EsCancelacion = True Then
                        .Cargo = CantidadAbonar
                        .Credito = 0
                    Else
                        If (CantidadAbonar) < 0 Then
                            .Cargo = CantidadAbonar * -1
                            .Credito = 0
                        Else
                            .Cargo = 0
                            .Credito = CantidadAbonar
                        End If
                    End If
                    .Moneda = Moneda
                    .Paridad = Paridad
                    ' Unlike the bank line, which stores 0, this line stores the invoice number
                    ' and series, marked with TipoMovimiento "P".
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFactura
                    .TipoMovimiento = "P"
                    .ReferPoliza = ""
                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)
                    ' The UUID ties the line to the invoice's XML. The memorandum client line
                    ' passes an empty string here.
                    .UUIDxml = UUIDxml.ToString()
                End With
                Return PolizaRec
            Catch ex As Exception
                Throw ex
            End Try

        End Function

    End Class

End Namespace
