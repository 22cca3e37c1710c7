' Builds one accounting policy for a customer's payment against one or more invoices, then saves
' it and returns its folio. The rows of eFacturasPagar_DataSet drive the flow: a bank charge line
' comes first, then each invoice row adds a client credit line and, depending on flags in the
' first header row of book eConfigGral document 1, VAT, dollar complement and exchange gain/loss
' lines. An optional memorandum-account block follows, and all lines are saved together. The two
' Inserta helpers shown build single lines; the others are called but defined elsewhere in the
' class.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Definitions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

        ''' <summary>
        ''' Returns the folio of the saved policy. The first header row supplies the invoice number
        ''' used as the policy number for every line, the series and the header parity. Each header
        ''' row is one invoice being paid.
        ''' </summary>
        Public Function ContabilizaPagoCxC(CveCtaCliente As String,
                                           MontoPagoTotal As Double,
                                           Moneda As String, CveCtaBanco As String,
                                           FechaPago As Date,
                                           eFacturasPagar_DataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                           Optional EsCancelacion As Boolean = False, Optional fechaTimbrado As Date = Nothing) As Integer
            ' On success this is overwritten by the folio. Any exception is rethrown, so the
            ' initial 2 is never returned from a failure path.
            Dim ret As Integer = 2
            Try

                Dim PolizaInfoList As New List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo)
                Dim IdCapturaDePoliza As Integer = ObtenIdCapturaDePoliza()
                CargaMesAñoProceso()
                ' All configuration flags and account keys below are read from the first header
                ' row of document 1 of this book, so the check on the next line has to run before
                ' any of them.
                Dim bkDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                bkDoc.SetNumDocto(1)
                If bkDoc.dtEnc Is Nothing OrElse bkDoc.dtEnc.Rows.Count <= 0 Then Throw New System.Exception("No pude encontrar el documento [1] del book eConfigGral.")
                Dim policyBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL
                policyBAL.ConnectionString = Me.ConnectionString

                Dim fechaPoliza As Date
                Dim FolioPoliza As Long
                Dim parid As Double

                ' Month and year are both compared. A cancellation always counts as the
                ' same month, so it keeps the payment date.
                If fechaTimbrado = Nothing Then fechaTimbrado = FechaPago
                ' String.Compare is not involved here. Or, unlike OrElse, evaluates both sides,
                ' but both are plain Boolean tests.
                Dim MesIgual As Boolean = IIf((DateAndTime.Month(FechaPago) = DateAndTime.Month(fechaTimbrado) AndAlso DateAndTime.Year(FechaPago) = DateAndTime.Year(fechaTimbrado)) Or EsCancelacion, True, False)
                ' DateSerial with day 0 of the following month yields the last day of the payment
                ' month; for December, month 13 rolls into the next year and day 0 still lands on
                ' the last day of December.
                Dim timbradoMayorMesPago As Boolean = If(fechaTimbrado > CDate(DateSerial(DateAndTime.Year(FechaPago), DateAndTime.Month(FechaPago) + 1, 0)), True, False)
                Dim fechaTimb As Date = fechaTimbrado
                Dim limitTimbrado As Date
                limitTimbrado = CDate(DateSerial(DateAndTime.Year(FechaPago), DateAndTime.Month(FechaPago) + 1, 0))

                ' The payment date is kept when the stamp falls in the payment month, or within
                ' five days after that month ends. Example: a payment late in one month stamped on
                ' the 3rd of the next month posts on the payment date; stamped on the 10th, it
                ' posts on the stamp date. A stamp earlier than the payment month also takes the
                ' stamp date.
                If (MesIgual Or (timbradoMayorMesPago And fechaTimb <= limitTimbrado.AddDays(5))) = True Then
                    fechaPoliza = FechaPago
                Else
                    fechaPoliza = fechaTimbrado
                End If

                ' The folio is numbered per year and month of the posting date, so fechaPoliza
                ' must be final before this call.
                FolioPoliza = policyBAL.GetNextFolio_Serie_AnioMesProceso(DateAndTime.Year(fechaPoliza), DateAndTime.Month(fechaPoliza), IdCapturaDePoliza)
                ' A blank header Paridad becomes 0. Later conversions that use parid then yield
                ' zero amounts.
                parid = IIf(String.IsNullOrEmpty(eFacturasPagar_DataSet.HeaderTable.Rows(0)("Paridad").ToString.Trim), 0, eFacturasPagar_DataSet.HeaderTable.Rows(0)("Paridad"))
                ' String.Compare used as a Boolean is True for any non-zero result, so this branch
                ' and the others like it run when Moneda is not MXN, ignoring case.
                If (String.Compare(bkDoc.dtEnc.Rows(0).Item("FacturasAPolizasDolares").ToString.Trim, "S", True) = 0) AndAlso String.Compare(Moneda, "MXN", True) Then
                    If String.IsNullOrEmpty(bkDoc.dtEnc.Rows(0).Item("CveCtaDolaresComplem")) Then Throw New Exception("La Factura tiene Moneda Dólares, y se configuró asiento contable pero Cuenta Complementaria no está en el book 'eConfigGral'")
                    If String.IsNullOrEmpty(bkDoc.dtEnc.Rows(0).Item("CveCtaUtilidadPerdidaDolares")) Then Throw New Exception("La Factura tiene Moneda Dólares, y se configuró asiento contable pero Cuenta Utilidad/Perdida no está en el book 'eConfigGral'")
                End If
                ' A zero folio stops the process before any line is built.
                If FolioPoliza = 0 Then
                    Throw New Exception("No se pudo obtener siguiente Folio de Póliza a utilizar")
                    Exit Try
                End If

                ' The first row's invoice number becomes NumPoliza and the reference for every
                ' line, including lines for other invoices.
                Dim Facturas As String = eFacturasPagar_DataSet.HeaderTable.Rows(0).Item("NumReferencia")
                Dim SerieFacturas As String = eFacturasPagar_DataSet.HeaderTable.Rows(0).Item("SerieReferencia").ToString.Trim
                ' This reads the first invoice's document. The loop below replaces it, so after
                ' the loop it holds the last row's invoice.
                Dim TotalRegistroInfo As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = Me.ObtenInfoFACTURA(SerieFacturas, Facturas)
                Dim contab As New Aldevia.CLS_ContabilizaBAL
                Dim depto As String = ""
                Dim concpt As String = ""
                Dim servs As String = ""
                ' Department and concept are resolved only when the CopaConceptoSer column exists
                ' and ProcesoAldevia holds. Otherwise they stay empty and the line helpers fall
                ' back to department "50".
                If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                    contab.ObtenInfoFACTURA(TotalRegistroInfo)
                    depto = contab.ObtenDeptoContable(contab.DepartamentoFactura)
                    If depto.ToString.Trim = "" Then
                        ' An empty department from the invoice falls back to one chosen by series.
                        depto = contab.ObtenDeptoVacio(SerieFacturas)
                    End If
                    concpt = contab.ServicioFactura
                    ' A single "." counts as an empty service, just like blank text.
                    If concpt.ToString.Trim = "" Or concpt.ToString.Trim = "." Then
                        concpt = contab.ObtenServicioVacio(SerieFacturas)
                    End If
                    servs = concpt
                End If

                ' Converts the bank amount to pesos with the header parity. Example: 1000 in USD
                ' at 17.5 becomes 17500. MontoPagoTotal stays converted for every later use in
                ' this method.
                If String.Compare(Moneda, "MXN", True) Then MontoPagoTotal *= parid

                ' The bank line gets no movement number, so the helper assigns 1. The line counter
                ' therefore starts at 2 for the lines that follow.
                PolizaInfoList.Add(InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco, MontoPagoTotal, Facturas, fechaPoliza, IdCapturaDePoliza, FolioPoliza, EsCancelacion, concpt, depto))
                Dim numRegistro As Integer = 2

                For Each fila As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                    Dim SerieRef_for As String = fila("SerieReferencia")
                    Dim NumRef_for As String = fila("NumReferencia")
                    ' A null Credito counts as zero paid for that invoice.
                    Dim AbonoRef_for As Double = IIf(IsDBNull(fila("Credito")), 0, fila("Credito"))
                    Dim MonedaRef_for As String = fila("Moneda").ToString.Trim
                    ' MontoXML is read as the parity recorded with the payment. It is compared
                    ' against parid in the exchange formulas below.
                    Dim paridadXML_Pago As Decimal = fila("MontoXML")

                    TotalRegistroInfo = Me.ObtenInfoFACTURA(SerieRef_for, NumRef_for)
                    Dim paridadFact As Double = TotalRegistroInfo.dtEnc.Rows(0).Item("Paridad")
                    ' When a foreign-currency row has MontoXML equal to 1, that row's paridad
                    ' replaces parid. The change also carries into later rows and the memorandum
                    ' block, since parid is never reset.
                    If fila("Moneda") <> "MXN" AndAlso fila("MontoXML") = 1 Then
                        parid = fila("paridad")
                    End If
                    ' The client credit uses the invoice's own parity, not the payment parity.
                    ' Example: 100 USD on an invoice stamped at 18 credits 1800.
                    Dim montoAbonado As Decimal = AbonoRef_for
                    If Not String.IsNullOrEmpty(MonedaRef_for) AndAlso String.Compare(MonedaRef_for, "MXN", True) Then
                        montoAbonado *= paridadFact
                    End If
                    'aqui contabiliza los depositos
                    If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                        contab.ObtenInfoFACTURA(TotalRegistroInfo)
                        depto = contab.ObtenDeptoContable(contab.DepartamentoFactura)
                        If depto.ToString.Trim = "" Then
                            depto = contab.ObtenDeptoVacio(SerieRef_for)
                        End If
                        concpt = contab.ServicioFactura
                        If concpt.ToString.Trim = "" Or concpt.ToString.Trim = "." Then
                            concpt = contab.ObtenServicioVacio(SerieRef_for)
                        End If
                    End If

                    ' Each invoice's credit line takes the next movement number. Its UUID, account
                    ' and currency come from the row, while the policy reference stays the first
                    ' invoice.
                    PolizaInfoList.Add(InsertaPagoFacturaCxC_CreditoCLIENTE(fila("UUIDxml").ToString.Trim, fila("CveCtaContable").ToString.Trim, NumRef_for, montoAbonado, Facturas, SerieRef_for, MonedaRef_for, parid, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, concpt, depto, numRegistro))
                    numRegistro += 1

                    'Se valida el Iva a trasladar, como se hacia desde que se esperaban los pagos del cliente para contabilizar cxc. Se pide que solo sea en caso de que se haya configurado asi
                    'la ocasion de que el cliente pague solo una parte
                    Dim AfectaIVAenChequesCxP As String = ""
                    If bkDoc.dtEnc.Rows(0).Item("AfectaIVAenChequesCxP") IsNot Nothing AndAlso bkDoc.dtEnc.Rows(0).Item("AfectaIVAenChequesCxP") IsNot DBNull.Value Then AfectaIVAenChequesCxP = bkDoc.dtEnc.Rows(0).Item("AfectaIVAenChequesCxP")
                    If String.IsNullOrWhiteSpace(AfectaIVAenChequesCxP) AndAlso String.Compare(AfectaIVAenChequesCxP.ToString.Trim, "S", True) = 0 Then

                        Dim IvaPagoCxC As Double = 0

                        If IvaPagoCxC > 0 Then
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumRef_for, IvaPagoCxC, bkDoc.dtEnc.Rows(0).Item("CveCtaIva16").ToString.Trim, Facturas, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, "50"))
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumRef_for, IvaPagoCxC, bkDoc.dtEnc.Rows(0).Item("CveCtaIvaTrasladado16").ToString.Trim, Facturas, fechaPoliza, FolioPoliza, IdCapturaDePoliza, SerieRef_for, EsCancelacion))
                        End If
                    End If

                    'Aqui se valida si Cta Complementaria se Aplica los pagos, puede ser en chequeCxC, o 
                    'mas reciente, hoy 11-21 cuando se le paga con depositos
                    '21-08-2020 Se mueve a abajo por la afectacion de utilidad/Perdida cambiaria o complementaria dolares.
                    Dim AfectaIVAenPagosCxC As String = ""
                    ' The flag is read as text; a null or DBNull cell leaves it empty, which
                    ' disables the VAT lines.
                    If bkDoc.dtEnc.Rows(0).Item("AfectaIVAenPagosCxC") IsNot Nothing AndAlso bkDoc.dtEnc.Rows(0).Item("AfectaIVAenPagosCxC") IsNot DBNull.Value Then AfectaIVAenPagosCxC = bkDoc.dtEnc.Rows(0).Item("AfectaIVAenPagosCxC")
                    If Not String.IsNullOrWhiteSpace(AfectaIVAenPagosCxC) AndAlso String.Compare(AfectaIVAenPagosCxC.ToString.Trim, "S", True) = 0 Then

                        Dim montoTotFactura As Double = ObtenTotalFactura(TotalRegistroInfo)
                        Dim ivaFact As Double = ObtenIvaFactura(TotalRegistroInfo)
                        ' The paid share is capped at 1 by taking the larger of the invoice total
                        ' and the amount paid. Example: total 1160, VAT 160, payment 580 gives 0.5
                        ' and 80 of VAT moved. A payment of 1500 gives 1 and the full 160.
                        Dim porcentajePagado As Double = AbonoRef_for / Math.Max(montoTotFactura, AbonoRef_for)
                        Dim IvaAplicadoPago As Double = ivaFact * porcentajePagado

                        ' The two VAT lines are charged and credited for the same amount, so the
                        ' pair nets to zero in the policy. They take no movement number argument
                        ' here.
                        If IvaAplicadoPago > 0 Then
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CargoIVAxTrasladar(CveCtaCliente, NumRef_for, IvaAplicadoPago, bkDoc.dtEnc.Rows(0).Item("CveCtaIva16"), Facturas, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, "50"))
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CreditoIVAtrasladado(CveCtaCliente, NumRef_for, IvaAplicadoPago, bkDoc.dtEnc.Rows(0).Item("CveCtaIvaTrasladado16"), Facturas, fechaPoliza, FolioPoliza, IdCapturaDePoliza, SerieRef_for, EsCancelacion))
                        End If
                    End If

                    Dim FacturasAPolizasDolares As String = ""
                    If bkDoc.dtEnc.Rows(0).Item("FacturasAPolizasDolares") IsNot Nothing AndAlso bkDoc.dtEnc.Rows(0).Item("FacturasAPolizasDolares") IsNot DBNull.Value Then FacturasAPolizasDolares = bkDoc.dtEnc.Rows(0).Item("FacturasAPolizasDolares")
                    ' With dollar policies enabled, every foreign-currency row gets both a
                    ' complement line and a gain/loss line. The else branch only posts gain/loss
                    ' when the parities differ.
                    If Not String.IsNullOrWhiteSpace(FacturasAPolizasDolares) AndAlso String.Compare(FacturasAPolizasDolares, "S", True) = 0 Then
                        If Not String.IsNullOrEmpty(MonedaRef_for) AndAlso String.Compare(MonedaRef_for, "MXN", True) Then
                            ' Mixes the converted total with the unconverted credit. Example:
                            ' total 1800, credit 100, parid 18, payment parity 17 gives (1800 -
                            ' 100) - 100 * 1 = 1600.
                            Dim perdCamb As Double = (MontoPagoTotal - AbonoRef_for) - (AbonoRef_for * (parid - paridadXML_Pago))
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_ComplementariaDolares(bkDoc.dtEnc.Rows(0).Item("CveCtaDolaresComplem"), NumRef_for, perdCamb, Facturas, SerieRef_for, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion))

                            ' The exchange difference on the amount paid. With the same numbers,
                            ' 100 * (18 - 17) = 100.
                            Dim UtilidadPagos As Double = (AbonoRef_for * (parid - paridadXML_Pago))
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(bkDoc.dtEnc.Rows(0).Item("CveCtaUtilidadPerdidaDolares"), bkDoc.dtEnc.Rows(0).Item("CveCtaPerdidaUSD"), NumRef_for, UtilidadPagos, Facturas, SerieRef_for, MonedaRef_for, parid, fila("UUIDxml").ToString.Trim, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion))
                        End If
                    Else
                        ' Math.Abs(...) > 0 just means the payment parity differs from the invoice
                        ' parity.
                        If Not String.IsNullOrEmpty(MonedaRef_for) AndAlso String.Compare(MonedaRef_for, "MXN", True) AndAlso Math.Abs(parid - paridadFact) > 0 Then
                            ' Converts the payment at parid and subtracts the amount credited at
                            ' the invoice parity. Example: 100 USD at 18.5 against 1800 credited
                            ' gives 50.
                            Dim DiferenciaMontoPagado As Decimal = Decimal.Subtract(AbonoRef_for * parid, Math.Round(montoAbonado, 2))
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_UtilidadPerdidaCambiaria(bkDoc.dtEnc.Rows(0).Item("CveCtaUtilidadUSD"), bkDoc.dtEnc.Rows(0).Item("CveCtaPerdidaUSD"), NumRef_for, DiferenciaMontoPagado, Facturas, SerieRef_for, MonedaRef_for, parid, fila("UUIDxml").ToString.Trim, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion))
                        End If
                    End If
                Next

                Dim CxCContabilizaCtasOrden As String = ""
                If bkDoc.dtEnc.Rows(0).Item("CxCContabilizaCtasOrden") IsNot Nothing AndAlso bkDoc.dtEnc.Rows(0).Item("CxCContabilizaCtasOrden") IsNot DBNull.Value Then CxCContabilizaCtasOrden = bkDoc.dtEnc.Rows(0).Item("CxCContabilizaCtasOrden")
                ' Memorandum accounts are posted only when this flag is "S". A missing
                ' CtaDevengarOrden then aborts the whole policy rather than skipping the block.
                If Not String.IsNullOrWhiteSpace(CxCContabilizaCtasOrden) AndAlso String.Compare(CxCContabilizaCtasOrden, "S", True) = 0 Then
                    With bkDoc.dtEnc.Rows(0)
                        If Not IsDBNull(.Item("CtaDevengarOrden")) Then
                            ' The order charge covers the full converted payment and carries the
                            ' concept captured before the loop.
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CargoCtaDevengarOrden(.Item("CtaDevengarOrden"), MontoPagoTotal, Facturas, SerieFacturas, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, servs, numRegistro))
                            numRegistro += 1
                            Dim facturak As New CLS_ComprobanteBAL
                            For Each fila As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                                ' Every row must have both search keys, since CveBusqueda1 is the
                                ' charge account for the order income lines. One missing key
                                ' throws and nothing is saved.
                                If Not IsDBNull(fila("CveBusqueda1")) AndAlso Not IsDBNull(fila("CveBusqueda2")) Then
                                    Dim SerieRef As String = fila("SerieReferencia")
                                    Dim NumRef As String = fila("NumReferencia")
                                    Dim AbonoRef As Double = IIf(IsDBNull(fila("Credito")), 0, fila("Credito"))
                                    Dim MonedaRef As String = fila("Moneda").ToString.Trim
                                    Dim paridadXML As Decimal = fila("MontoXML")
                                    Dim CuentaCargo As Integer = fila("CveBusqueda1")
                                    Dim CuentaAbono As Integer = fila("CveBusqueda2")
                                    Dim montoAbonado As Decimal = AbonoRef
                                    If Not String.IsNullOrEmpty(MonedaRef) AndAlso String.Compare(MonedaRef, "MXN", True) Then
                                        ' Unlike the client credit above, this amount is converted
                                        ' with the payment's MontoXML value rather than the
                                        ' invoice parity.
                                        montoAbonado = Decimal.Multiply(montoAbonado, paridadXML)
                                    End If
                                    ' Detail rows come from whichever invoice the first loop read
                                    ' last, not necessarily from the row being processed.
                                    If TotalRegistroInfo.dtDet IsNot Nothing AndAlso TotalRegistroInfo.dtDet.Rows.Count > 0 Then
                                        For Each fil As DataRow In TotalRegistroInfo.dtDet.Rows
                                            If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("CopaConceptoSer") Then
                                                Dim clvprod As String = fil("ClaveProducto").ToString.Trim
                                                ' The department is only filled when still empty, so
                                                ' the value left by the first loop is reused when
                                                ' present.
                                                If depto.ToString.Trim = "" Then
                                                    depto = contab.ObtenDeptoVacio(SerieRef)
                                                End If
                                                concpt = clvprod
                                                If concpt.ToString.Trim = "" Or concpt.ToString.Trim = "." Then
                                                    concpt = contab.ObtenServicioVacio(SerieRef)
                                                End If
                                            End If
                                            ' Each detail row of that document adds one income
                                            ' line for the same montoAbonado, with that row's
                                            ' product key as the account and the next movement
                                            ' number.
                                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CreditoIngresoORDEN(fila("UUIDxml").ToString.Trim, fil("ClaveProducto").ToString.Trim, NumRef, montoAbonado, Facturas, SerieRef, MonedaRef, parid, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, CuentaCargo, concpt, depto, numRegistro))
                                            numRegistro += 1
                                        Next
                                    End If
                                Else
                                    Throw New Exception("ContabilizaPagoCxC: No se logro capturar los ingresos a la poliza de la cuenta por devengar.")
                                End If
                            Next
                            ' The department argument is skipped, so the order bank line gets
                            ' department "50".
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CargoBANCO(.Item("CtaBancoOrden"), MontoPagoTotal, Facturas, fechaPoliza, IdCapturaDePoliza, FolioPoliza, EsCancelacion, servs, , numRegistro))
                            numRegistro += 1
                            ' The order client line has no UUID or currency and uses the first
                            ' invoice number as both the reference and the policy number.
                            PolizaInfoList.Add(InsertaPagoFacturaCxC_CreditoCLIENTE("", .Item("CtaClienteOrden"), Facturas, MontoPagoTotal, Facturas, SerieFacturas, "", parid, fechaPoliza, FolioPoliza, IdCapturaDePoliza, EsCancelacion, servs, , numRegistro))
                        Else
                            Throw New Exception("ContabilizaPagoCxC: No se encontró una cuenta por devengar, favor de declarar el la configuracion general del sinf.")
                        End If
                    End With
                End If
                Dim PolizaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                ' All lines are handed over in one call, in the order they were added, so a
                ' failure in any earlier step means nothing is saved.
                PolizaBAL.Save(PolizaInfoList, Nothing)
                ret = FolioPoliza
            Catch ex As Exception
                Throw ex
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Returns the Id of the "PolizaCxC" capture configuration. When none is found, the
        ''' function ends without a Return and VB yields 0 for the Integer result.
        ''' </summary>
        Protected Function ObtenIdCapturaDePoliza() As Integer
            Try
                Dim PolicyConfigInf As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_PolicyConfigInfo
                PolicyConfigInf = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")).GetCapturaPolizaCxC_CxP("PolizaCxC")
                If PolicyConfigInf IsNot Nothing Then Return PolicyConfigInf.Id
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the bank side of the payment. A normal positive amount is a charge. A negative
        ''' amount becomes a credit of its absolute value. A cancellation credits the amount as
        ''' passed.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoBANCO(CveCtaBanco As String, MontoPagoTotal As Double, NumFacturaEncPol As String, FechaPoliza As Date, IdCapturaPoliza As Integer, FolioPoliza As Long, Optional EsCancelacion As Boolean = False, Optional ConceptoServicio As String = "", Optional CveDepartamentoContable As String = "", Optional ByVal NumMovimiento As Integer = 0) As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Try
                Dim PolInfo_CargoBanco As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
                With PolInfo_CargoBanco
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"
                    ' Search keys mark the line as a payment or a cancellation. Both keys always
                    ' hold the same value.
                    If EsCancelacion Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaBanco
                    ' A blank or whitespace department falls back to "50".
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0
                    Dim cuenta As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL).GetCuentaInfo(CveCtaBanco)
                    ' An unknown account or empty description leaves DescripCuenta as an empty
                    ' string instead of failing.
                    .DescripCuenta = If(cuenta IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(cuenta.Descripcion), cuenta.Descripcion, "")
                    .ReferenciaMovto = "BANCO PAGO DE CLIENTE CXC"
                    If EsCancelacion Then .ReferenciaMovto = "CANC BANCO PAGO DE CLIENTE CXC"
                    .FechaPoliza = FechaPoliza
                    ' Cancellations are dated today. MesProceso and AnioProceso below still come
                    ' from the FechaPoliza argument, so the two dates can fall in different
                    ' months.
                    If EsCancelacion Then .FechaPoliza = Now.Date
                    .FechaMovto = Now()
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaPoliza
                    ' Zero or a negative number means the line is the first movement.
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ConceptoServicio
                    If EsCancelacion Then
                        .Cargo = 0
                        .Credito = MontoPagoTotal
                    Else
                        If MontoPagoTotal < 0 Then
                            .Cargo = 0
                            .Credito = MontoPagoTotal * -1
                        Else
                            .Cargo = MontoPagoTotal
                            .Credito = 0
                        End If
                    End If
                    ' Rounding happens after the side is chosen, so a small amount can round to
                    ' 0.00 on its side.
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)
                End With
                Return PolInfo_CargoBanco
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the client side, the mirror of the bank line. A normal positive amount is a
        ''' credit, a negative amount becomes a charge of its absolute value, and a cancellation
        ''' charges the amount as passed.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CreditoCLIENTE(UUIDxml As String, CveCtaCliente As String, NumFactura As String, CantidadAbonar As Double, NumFacturaEncPol As String, SerieFactura As String, Moneda As String, Paridad As Double, FechaPoliza As Date, FolioPoliza As Long, IdCapturaContable As Integer, Optional EsCancelacion As Boolean = False, Optional ConceptoServicio As String = "", Optional CveDepartamentoContable As String = "", Optional ByVal NumMovimiento As Integer = 0) As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Try
                Dim PolInfo_CreditoCliente As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
                With PolInfo_CreditoCliente
                    .CveBusqueda1 = "PAGO"
                    .CveBusqueda2 = "PAGO"
                    If EsCancelacion Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                    End If
                    .Estatus = "P"
                    .CveCtaContable = CveCtaCliente
                    .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CveDepartamentoContable), CveDepartamentoContable, "50")
                    .EstatusDet = 0
                    Dim cuentac As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL).GetCuentaInfo(CveCtaCliente)
                    .DescripCuenta = cuentac.Descripcion
                    ' The text joins series and number with no separator, then appends the client
                    ' account key.
                    .ReferenciaMovto = "PAGO DE CLIENTE A FACTURA/" & SerieFactura & NumFactura & " #Cuenta Cliente:: " & CveCtaCliente
                    If EsCancelacion Then .ReferenciaMovto = "CANC PAGO DE CLIENTE A FACTURA/" & SerieFactura & NumFactura & " #Cuenta Cliente:: " & CveCtaCliente
                    .FechaPoliza = FechaPoliza
                    ' As with the bank line, a cancellation is dated today while the process month
                    ' and year use the argument.
                    If EsCancelacion Then .FechaPoliza = Now.Date
                    .FechaMovto = Now()
                    .FolioPoliza = FolioPoliza
                    .NumPoliza = NumFacturaEncPol
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                    .CopaConceptoServicio = ConceptoServicio
                    If EsCancelacion Then
                        .Cargo = CantidadAbonar
                        .Credito = 0
                    Else
                        If CantidadAbonar < 0 Then
                            .Cargo = CantidadAbonar * -1
                            .Credito = 0
                        Else
                            .Cargo = 0
                            .Credito = CantidadAbonar
                        End If
                    End If
                    ' The currency and parity are stored only on client lines, so exchange
                    ' information stays attached to the invoice being paid.
                    .Moneda = Moneda
                    .Paridad = Paridad
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    ' Unlike the bank line, this line references the specific invoice by number
                    ' and series, and TipoMovimiento "P" marks it.
                    .NumReferencia = NumFactura
                    .SerieReferencia = SerieFactura
                    .TipoMovimiento = "P"
                    .ReferPoliza = ""
                    .MesProceso = Month(FechaPoliza)
                    .AnioProceso = Year(FechaPoliza)
                    .UUIDxml = UUIDxml.ToString
                End With
                Return PolInfo_CreditoCliente
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
