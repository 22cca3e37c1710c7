' Builds the entities for a payment-type CFDI using the CFDLib types. Convert2Comprobante40 turns
' an operation and its issuer company into a version 4.0 Comprobante of type "P", with one
' Concepto taken from the operation's first detail line. ConvertPagotoCFDPago maps the internal
' payment list, with its related documents and tax groups, onto the CFDLib payment complement
' classes. The two functions do not call each other and share no state. Both read
' gGeneralConfig.CFDVersion, which decides the version string and the default exchange rates.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.PROCNASA.GLOBAL

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL


        ''' <summary>
        ''' Returns a new Comprobante. Any failure inside, such as a missing receiver, postal code
        ''' or detail line, is rethrown as a plain Exception whose message starts with a fixed
        ''' method label.
        ''' </summary>
        Public Function Convert2Comprobante40(OperacionInfo As CLS_OperacionInfo,
                                            EmisorInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Cfd40.Comprobante
            Dim Comprobante As CFDLib.Entities.Cfd40.Comprobante = Nothing
            Try

                ' OperacionInfo is checked here, but EmisorInfo is not. A null issuer surfaces
                ' later as a wrapped null-reference error.
                If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")

                Dim XComprobante As New CFDLib.Entities.Cfd40.Comprobante()
                With XComprobante
                    ' Version is set only when the configured version is CFDI40. Otherwise it
                    ' keeps whatever default the CFDLib Comprobante has.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        .Version = "4.0"
                    End If

                    .PeriodicidadSAT = OperacionInfo.PeriodicidadSAT
                    .MesesSAT = OperacionInfo.MesesSAT
                    .AnioSAT = CStr(OperacionInfo.Anio)
                    .ExportacionSAT = OperacionInfo.ExportacionSAT

                    Dim Ahora As Date = Now
                    ' Rebuilding the date from its components drops the milliseconds, so the stamp
                    ' has whole-second precision. For example, 10:15:30.742 becomes 10:15:30.
                    Dim FechaLocal As Date = New Date(Ahora.Year, Ahora.Month, Ahora.Day, Ahora.Hour, Ahora.Minute, Ahora.Second)
                    ' Only this one license serial triggers time-zone handling. Every other
                    ' installation stamps the server's local time as it is.
                    If CONFIG.LicenseSerial = "PIV9-2060-1SJ0-0000" Then
                        ' The issuer's fiscal postal code picks the Windows time-zone id that the
                        ' current time is converted to. If the postal code matches none of the
                        ' three, FechaLocal keeps the truncated local time.
                        If EmisorInfo.DomicilioFical.CodigoPostal = "22106" Then   'Pacific Standard Time (Mexico)  HORA PACIFICO
                            FechaLocal = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Pacific Standard Time (Mexico)")
                        ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "32360" Then 'Central America Standard Time  - Mexico HORA DE MEXIICO
                            FechaLocal = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Central America Standard Time")
                        ElseIf EmisorInfo.DomicilioFical.CodigoPostal = "83293" Then 'US Mountain Standard Time  HORA PACIFICO (SONORA)
                            FechaLocal = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "US Mountain Standard Time")
                        End If
                        ' ConvertTimeBySystemTimeZoneId returns a value with fractional seconds,
                        ' so the date is truncated to whole seconds again before it is assigned.
                        .Fecha = New Date(FechaLocal.Year, FechaLocal.Month, FechaLocal.Day, FechaLocal.Hour, FechaLocal.Minute, FechaLocal.Second)
                    Else
                        .Fecha = FechaLocal
                    End If

                    .SubTotal = OperacionInfo.Subtotal
                    .Moneda = OperacionInfo.Moneda

                    .Total = OperacionInfo.TotalImporte
                    .TipoDeComprobante = "P"
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim()
                    ' CfdiRelacionados is always created, even when nothing is related. In that
                    ' case it stays an empty object.
                    .CfdiRelacionados = New CFDLib.Entities.Cfd40.CfdiRelacionados
                    ' Related CFDIs are filled only when both the relation type and the UUID text
                    ' are present.
                    If Not OperacionInfo.TipoRelacionCFDIRelacionado Is Nothing AndAlso Not OperacionInfo.UUIDCFDIRelacionado Is Nothing Then
                        .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim

                        If Not OperacionInfo.UUIDCFDIRelacionado Is Nothing Then
                            Dim ListCfdiRelacionados As New List(Of CFDLib.Entities.Cfd40.CfdiRelacionado)
                            ' UUIDCFDIRelacionado holds a comma-separated list, and each entry
                            ' becomes one CfdiRelacionado. For example, "A1, B2" gives two nodes
                            ' with UUIDs "A1" and "B2" after trimming.
                            Dim asignados = OperacionInfo.UUIDCFDIRelacionado.Split(","c).ToList
                            For Each item As String In asignados
                                Dim RelacionadoNode As New CFDLib.Entities.Cfd40.CfdiRelacionado
                                RelacionadoNode.UUID = item.Trim
                                ListCfdiRelacionados.Add(RelacionadoNode)
                            Next
                            .CfdiRelacionados.CfdiRelacionado = ListCfdiRelacionados
                        End If

                    End If

                    .Emisor = New CFDLib.Entities.Cfd40.Emisor
                    .Emisor.Rfc = EmisorInfo.Rfc
                    ' The issuer's fiscal regime comes from the global configuration, not from
                    ' EmisorInfo.
                    .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()
                    .Emisor.Nombre = EmisorInfo.RazonSocial
                    If Not OperacionInfo.FacAtrAdquirente Is Nothing Then
                        .Emisor.FacAtrAdquirente = OperacionInfo.FacAtrAdquirente
                    End If


                    '<<<<------------------ Receptor----------------->>>>
                    .Receptor = New CFDLib.Entities.Cfd40.Receptor
                    .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim()
                    .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim()
                    .Receptor.DomicilioFiscalReceptor = OperacionInfo.Receptor.DomicilioFical.CodigoPostal.Trim
                    ' A null receiver regime becomes an empty string instead of failing on Trim.
                    .Receptor.RegimenFiscalReceptor = If(IsNothing(OperacionInfo.Receptor.RegimenFiscalReceptor), "", OperacionInfo.Receptor.RegimenFiscalReceptor.Trim)
                    If Not OperacionInfo.ResidenciaFiscal Is Nothing Then
                        .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
                    End If
                    ' NumRegIdTrib is copied without trimming, unlike ResidenciaFiscal above it.
                    If Not OperacionInfo.NumRegIdTrib Is Nothing Then
                        .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                    End If
                    .Receptor.UsoCFDI = OperacionInfo.UsoCFDI

                    ' Conceptos
                    .Conceptos = New CFDLib.Entities.Cfd40.Conceptos
                    .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd40.Concepto)
                    ' The payment comprobante carries no top-level tax node, so Impuestos is left
                    ' Nothing.
                    .Impuestos = Nothing


                    Dim Concepto As New CFDLib.Entities.Cfd40.Concepto
                    ' Only Detalle(0) is used, and any further detail lines are ignored. An empty
                    ' Detalle list throws here and is reported through the catch block.
                    Concepto.ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                    Concepto.Cantidad = OperacionInfo.Detalle(0).Cantidad
                    Concepto.ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                    Concepto.Descripcion = OperacionInfo.Detalle(0).Descripcion
                    Concepto.ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                    Concepto.Importe = OperacionInfo.Detalle(0).Importe
                    Concepto.ObjetoImpuesto = OperacionInfo.Detalle(0).ObjetoImp
                    .Conceptos.Concepto.Add(Concepto)

                End With

                Comprobante = XComprobante

            Catch ex As Exception
                ' Only ex.Message reaches the new exception, and the original exception is not
                ' attached as its inner exception.
                Dim ErrorMsg As String = String.Format("CLS_OperacionBAL.Convert2Comprobante40: {0}", ex.Message, ex.StackTrace)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try

            Return Comprobante
        End Function

        ''' <summary>
        ''' Builds a new CFDLib payment for each input payment, in the same order. A null PagoList
        ''' throws here, because this function has no handler of its own.
        ''' </summary>
        Public Function ConvertPagotoCFDPago(PagoList As List(Of CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

            'Funcion para convertir la lista PagoList a la lista de Pagos del CFDlib

            Dim CfdPagoList As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

            For Each pPago As CLS_Pago In PagoList
                Dim CfdPago As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                CfdPago.FechaPago = pPago.FechaPago
                CfdPago.FormaDePagoP = pPago.FormaDePagoP
                CfdPago.MonedaP = pPago.MonedaP
                If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    ' Under CFDI40 an MXN payment gets the exchange rate "1", and under CFDI33 it
                    ' gets an empty string. Other currencies keep their given rate. The value is
                    ' written back into the caller's pPago before it is copied.
                    pPago.TipoCambioP = If(pPago.MonedaP = "MXN", "1", pPago.TipoCambioP)
                ElseIf gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    pPago.TipoCambioP = If(pPago.MonedaP = "MXN", "", pPago.TipoCambioP)
                End If
                CfdPago.TipoCambioP = pPago.TipoCambioP
                CfdPago.Monto = pPago.Monto
                CfdPago.NumOperacion = pPago.NumOperacion
                CfdPago.RfcEmisorCtaOrd = pPago.RfcEmisorCtaOrd
                CfdPago.NomBancoOrdExt = pPago.NomBancoOrdExt
                CfdPago.CtaOrdenante = pPago.CtaOrdenante
                CfdPago.RfcEmisorCtaBen = pPago.RfcEmisorCtaBen
                CfdPago.CtaBeneficiario = pPago.CtaBeneficiario
                CfdPago.TipoCadPago = pPago.TipoCadPago
                CfdPago.CertPago = pPago.CertPago
                CfdPago.CadPago = pPago.CadPago
                CfdPago.SelloPago = pPago.SelloPago

                'LLenar documentos Relacionados
                CfdPago.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                For Each pDoctoRelacionado As CLS_DoctoRelacionado In pPago.Documentos
                    Dim CfdDoctoRel As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                    CfdDoctoRel.IdDocumento = pDoctoRelacionado.IdDocumento
                    CfdDoctoRel.Serie = pDoctoRelacionado.Serie
                    CfdDoctoRel.Folio = pDoctoRelacionado.Folio
                    CfdDoctoRel.MonedaDR = pDoctoRelacionado.MonedaDR
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        ' A related document's exchange rate is carried over only when its
                        ' currency differs from the payment currency. For example, with MonedaP
                        ' "USD" and MonedaDR "MXN" the input rate is kept. With both "MXN" the
                        ' rate is "1" under CFDI40 and "" under CFDI33.
                        CfdDoctoRel.TipoCambioDR = If(CfdPago.MonedaP <> CfdDoctoRel.MonedaDR, pDoctoRelacionado.TipoCambioDR, "1")
                    ElseIf gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        CfdDoctoRel.TipoCambioDR = If(CfdPago.MonedaP <> CfdDoctoRel.MonedaDR, pDoctoRelacionado.TipoCambioDR, "")
                    End If
                    ' A document with no transfer list, no retention list and both totals at zero
                    ' is marked ObjetoImpDR "01" and gets no taxes. If any of the four conditions
                    ' fails, it is marked "02" and the input ImpuestosDR is assigned as it is.
                    ' ImpuestosDR itself must not be null, or this test throws.
                    If Nothing Is pDoctoRelacionado.ImpuestosDR.Traslados AndAlso pDoctoRelacionado.ImpuestosDR.TotalImpuestosTraslados = 0 AndAlso
                         Nothing Is pDoctoRelacionado.ImpuestosDR.Retenciones AndAlso pDoctoRelacionado.ImpuestosDR.TotalImpuestosRetenidos = 0 Then
                        CfdDoctoRel.ObjetoImpDR = "01"
                        CfdDoctoRel.ImpuestosDR = Nothing

                    Else
                        CfdDoctoRel.ObjetoImpDR = "02"
                        CfdDoctoRel.ImpuestosDR = pDoctoRelacionado.ImpuestosDR
                    End If
                    CfdDoctoRel.MetodoDePagoDR = pDoctoRelacionado.MetodoDePagoDR
                    CfdDoctoRel.NumParcialidad = pDoctoRelacionado.NumParcialidad
                    Dim TipoCambioDR As Double
                    ' TipoCambioDR is filled from the payment's rate when the document is not in
                    ' MXN and a rate exists. Otherwise it stays 0.
                    If pDoctoRelacionado.MonedaDR <> "MXN" AndAlso Not String.IsNullOrEmpty(pPago.TipoCambioP) Then
                        TipoCambioDR = CDbl(pPago.TipoCambioP)
                    End If
                    ' The amount strings are parsed with CDbl and rounded: the previous and
                    ' remaining balances to 2 decimals and the amount paid to 6. For example,
                    ' "1500.456" becomes "1500.46" for ImpSaldoAnt. Text that is not numeric
                    ' throws InvalidCastException.
                    CfdDoctoRel.ImpSaldoAnt = CStr(Math.Round(CDbl(pDoctoRelacionado.ImpSaldoAnt), 2))
                    CfdDoctoRel.ImpPagado = CStr(Math.Round(CDbl(pDoctoRelacionado.ImpPagado), 6))
                    CfdDoctoRel.ImpSaldoInsoluto = CStr(Math.Round(CDbl(pDoctoRelacionado.ImpSaldoInsoluto), 2))

                    CfdPago.Documentos.Add(CfdDoctoRel)

                Next

                'Impuestos Retenciones y Traslados
                CfdPago.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)
                ' Each tax group on the payment is rebuilt field by field. Its retentions and
                ' transfers are converted to the CFDLib classes, and the importes and rates are
                ' turned into Decimal with CDec.
                For Each pImpuestoInfo As CLS_Impuestos In pPago.Impuestos
                    Dim CfdImpuestoInfo As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                    CfdImpuestoInfo.TotalImpuestosRetenidos = pImpuestoInfo.TotalImpuestosRetenidos
                    CfdImpuestoInfo.TotalImpuestosTrasladados = pImpuestoInfo.TotalImpuestosTrasladados
                    'Retenciones
                    CfdImpuestoInfo.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                    ' Retenciones and Traslados are iterated without a null check, so each tax
                    ' group must supply both lists, even if they are empty.
                    For Each pRetencion As CLS_Retencion In pImpuestoInfo.Retenciones
                        Dim CfdRetencion As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                        CfdRetencion.Impuesto = pRetencion.Impuesto
                        CfdRetencion.Importe = CDec(pRetencion.Importe)
                        CfdImpuestoInfo.Retenciones.Add(CfdRetencion)
                    Next
                    'Traslados
                    CfdImpuestoInfo.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                    For Each pTraslado As CLS_Traslado In pImpuestoInfo.Traslados
                        Dim CfdTraslado As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                        CfdTraslado.Impuesto = pTraslado.Impuesto
                        CfdTraslado.TipoFactor = pTraslado.TipoFactor
                        ' CDec converts TasaOCuota using the current culture, so a value such as
                        ' "0.160000" depends on the decimal separator the thread's culture
                        ' expects.
                        CfdTraslado.TasaOCuota = CDec(pTraslado.TasaOCuota)
                        CfdTraslado.Importe = CDec(pTraslado.Importe)
                        CfdImpuestoInfo.Traslados.Add(CfdTraslado)
                    Next

                    CfdPago.Impuestos.Add(CfdImpuestoInfo)
                Next

                ' The payment is added only after its documents and tax groups are complete, so
                ' the returned list holds fully populated entries.
                CfdPagoList.Add(CfdPago)

            Next

            Return CfdPagoList
        End Function


    End Class
End Namespace
