' Turns the application's operation and payment records into the CFDLib 4.0 objects for a
' payment-type CFDI, and builds the placeholder operation that such a receipt starts from.
' CreateOperacionPago finds or creates the payment series and returns an operation with zero
' amounts and exactly one fixed detail line. Convert2Comprobante40 maps an operation plus issuer
' data to a Comprobante whose TipoDeComprobante is "P", reading only that first detail line.
' ConvertPagotoCFDPago maps payment entities and their related documents separately, loading each
' document's source operation to decide its tax object and tax summary. Both conversions read the
' shared gGeneralConfig, and ConvertPagotoCFDPago writes results back into the caller's document
' objects.
Imports CFDLib

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL
#Region "Conversiones a XML 4.0"

        ''' <summary>
        ''' Copies fields into one new Comprobante inside a With block. Any exception raised along
        ''' the way is wrapped, so callers see one exception type carrying a method-prefixed
        ''' message. EmisorInfo is not checked for Nothing, and it is dereferenced later.
        ''' </summary>
        Public Function Convert2Comprobante40(ByVal OperacionInfo As Facturak.EntityObjects.CLS_OperacionInfo, ByVal EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Cfd40.Comprobante

            ' Stays Nothing unless the whole mapping succeeds, because the catch block always
            ' rethrows.
            Dim newCFD As CFDLib.Entities.Cfd40.Comprobante = Nothing

            Try
                ' A missing operation fails at once with a clear message instead of a
                ' NullReferenceException deeper in the mapping; the catch below still adds its
                ' prefix.
                If (OperacionInfo Is Nothing) Then Throw New Exception(String.Format("No recibí un objeto OperacionInfo"))

                Dim CFD As CFDLib.Entities.Cfd40.Comprobante = New CFDLib.Entities.Cfd40.Comprobante
                With CFD

                    ' Only the CFDI40 setting assigns a Version; any other configured version
                    ' leaves whatever default the Comprobante constructor gives.
                    Select Case (gGeneralConfig.CFDVersion)
                        Case CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            .Version = "4.0"
                    End Select

                    .PeriodicidadSAT = OperacionInfo.PeriodicidadSAT
                    .MesesSAT = OperacionInfo.MesesSAT
                    .AnioSAT = OperacionInfo.Anio
                    .ExportacionSAT = OperacionInfo.ExportacionSAT
                    Dim Ahora As Date = Now
                    ' Rebuilding the DateTime from its parts drops sub-second precision, so
                    ' 10:15:30.750 becomes 10:15:30. The result has Kind Unspecified.
                    Dim fecha As Date = New DateTime(Ahora.Year, Ahora.Month, Ahora.Day, Ahora.Hour, Ahora.Minute, Ahora.Second)

                    ' Only when the configured license serial equals this literal does the stamp
                    ' date depend on the issuer's postal code. For any other license, the
                    ' truncated local time is used as is.
                    If (PROCNASA.GLOBAL.CONFIG.LicenseSerial = "ABCD-1234-EFGH-0000") Then
                        If (EmisorInfo.DomicilioFical.CodigoPostal = "22106") Then
                            ' ConvertTimeBySystemTimeZoneId converts the local now into the named
                            ' Windows zone. If that zone id is not installed on the machine, it
                            ' throws, and the catch below wraps the error. A postal code outside
                            ' the three listed keeps the local time computed above.
                            fecha = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Pacific Standard Time (Mexico)")
                        ElseIf (EmisorInfo.DomicilioFical.CodigoPostal = "32360") Then
                            fecha = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "Central America Standard Time")
                        ElseIf (EmisorInfo.DomicilioFical.CodigoPostal = "83293") Then
                            fecha = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Now.ToLocalTime(), "US Mountain Standard Time")
                        End If
                        .Fecha = (New DateTime(fecha.Year, fecha.Month, fecha.Day, fecha.Hour, fecha.Minute, fecha.Second))
                    Else
                        .Fecha = fecha
                    End If

                    .SubTotal = OperacionInfo.Subtotal
                    .Moneda = OperacionInfo.Moneda
                    .Total = OperacionInfo.TotalImporte
                    ' Every comprobante produced here is typed as a payment, whatever the source
                    ' operation was.
                    .TipoDeComprobante = "P"

                    ' Throws if ExpedidoEn or its CodigoPostal is Nothing; CreateOperacionPago
                    ' always sets ExpedidoEn from its postal code argument.
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim()
                    ' The relations container is always created, even when it stays empty because
                    ' no relation type or UUIDs were given.
                    .CfdiRelacionados = New CFDLib.Entities.Cfd40.CfdiRelacionados()

                    ' Both the relation type and the UUID text are required; if either is missing,
                    ' no related CFDI is written. The inner check on the next block repeats this
                    ' condition and is therefore always true here.
                    If OperacionInfo.TipoRelacionCFDIRelacionado IsNot Nothing AndAlso
                    OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim()

                        If (OperacionInfo.UUIDCFDIRelacionado IsNot Nothing) Then
                            Dim _CfdiRelacionados As New List(Of CFDLib.Entities.Cfd40.CfdiRelacionado)
                            ' Splits the comma-separated UUID text and trims each part, so "A, B"
                            ' gives two entries with UUIDs "A" and "B". An empty segment, as in
                            ' "A,,B", still yields an entry with an empty UUID.
                            For Each uuid As String In OperacionInfo.UUIDCFDIRelacionado.Split(","c).ToList
                                _CfdiRelacionados.Add(New CFDLib.Entities.Cfd40.CfdiRelacionado With {
                                .UUID = uuid.Trim
                            })
                            Next
                            ' Replaces the list wholesale rather than appending, so only UUIDs
                            ' from this operation appear.
                            .CfdiRelacionados.CfdiRelacionado = _CfdiRelacionados
                        End If

                    End If

                    .Emisor = New CFDLib.Entities.Cfd40.Emisor
                    .Emisor.Rfc = EmisorInfo.RFC
                    ' The issuer's tax regime comes from the global configuration, not from
                    ' EmisorInfo.
                    .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()
                    .Emisor.Nombre = EmisorInfo.RazonSocial
                    ' Optional issuer attribute; it is left unset when the operation carries none.
                    If (OperacionInfo.FacAtrAdquirente IsNot Nothing) Then
                        .Emisor.FacAtrAdquirente = OperacionInfo.FacAtrAdquirente
                    End If

                    .Receptor = New CFDLib.Entities.Cfd40.Receptor
                    ' Receptor fields are trimmed and must not be Nothing, or Trim throws. This
                    ' includes the receiver's postal code and tax regime, which
                    ' CreateOperacionPago does not fill in.
                    .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim()
                    .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim()
                    .Receptor.DomicilioFiscalReceptor = OperacionInfo.Receptor.DomicilioFical.CodigoPostal.Trim()
                    .Receptor.RegimenFiscalReceptor = OperacionInfo.Receptor.RegimenFiscalReceptor.Trim()
                    ' ResidenciaFiscal and NumRegIdTrib are optional and copied only when present.
                    ' Only ResidenciaFiscal is trimmed.
                    If OperacionInfo.ResidenciaFiscal IsNot Nothing Then
                        .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
                    End If
                    If OperacionInfo.NumRegIdTrib IsNot Nothing Then
                        .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                    End If
                    .Receptor.UsoCFDI = OperacionInfo.UsoCFDI

                    .Conceptos = New CFDLib.Entities.Cfd40.Conceptos
                    .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd40.Concepto)
                    ' No document-level tax node is written for this receipt.
                    .Impuestos = Nothing

                    ' Exactly one concept is emitted, always taken from Detalle(0). An empty
                    ' Detalle list throws ArgumentOutOfRangeException, which is wrapped by the
                    ' catch, and any further detail lines are ignored.
                    Dim Concepto As New CFDLib.Entities.Cfd40.Concepto
                    With Concepto
                        .ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                        .Cantidad = OperacionInfo.Detalle(0).Cantidad
                        .ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                        .Descripcion = OperacionInfo.Detalle(0).Descripcion
                        .ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                        .Importe = OperacionInfo.Detalle(0).Importe
                        .ObjetoImpuesto = OperacionInfo.Detalle(0).ObjetoImp
                    End With

                    .Conceptos.Concepto.Add(Concepto)

                End With
                newCFD = CFD

            Catch ex As Exception
                ' The rethrown exception carries only this prefixed message text, after it has
                ' also been written to the console.
                Dim msg As String = String.Format("CLS_OperacionBAL.Convert2Comprobante40: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try

            Return newCFD

        End Function

        ''' <summary>
        ''' Builds one CFDLib payment per input payment, in the same order. For each related
        ''' document it adds a document entry, and when that document's source operation has taxes,
        ''' also a tax block. The payment-level taxes are appended after all documents. The input
        ''' documents are modified: their ObjetoImpDR and ImpuestosDR are overwritten.
        ''' </summary>
        Public Function ConvertPagotoCFDPago(ByVal PagoList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

            Dim ListPagoCFD As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
            For Each item As Facturak.EntityObjects.Complementos.CLS_Pago In PagoList
                Dim pago As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                pago.FechaPago = item.FechaPago
                pago.FormaDePagoP = item.FormaDePagoP
                pago.MonedaP = item.MonedaP
                pago.TipoCambioP = item.TipoCambioP
                pago.Monto = item.Monto
                pago.NumOperacion = item.NumOperacion
                pago.RfcEmisorCtaOrd = item.RfcEmisorCtaOrd
                pago.NomBancoOrdExt = item.NomBancoOrdExt
                pago.CtaOrdenante = item.CtaOrdenante
                pago.RfcEmisorCtaBen = item.RfcEmisorCtaBen
                pago.CtaBeneficiario = item.CtaBeneficiario
                pago.TipoCadPago = item.TipoCadPago
                pago.CertPago = item.CertPago
                pago.CadPago = item.CadPago
                pago.SelloPago = item.SelloPago

                pago.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                pago.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)

                ' Each related document is copied field by field, then enriched with tax data
                ' looked up from the operation it refers to.
                For Each _Docto As Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado In item.Documentos
                    Dim doc As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                    doc.IdDocumento = _Docto.IdDocumento
                    doc.Serie = _Docto.Serie
                    doc.Folio = _Docto.Folio
                    doc.MonedaDR = _Docto.MonedaDR
                    doc.TipoCambioDR = _Docto.TipoCambioDR
                    doc.MetodoDePagoDR = _Docto.MetodoDePagoDR
                    doc.NumParcialidad = _Docto.NumParcialidad

                    Dim tc As Double = 1
                    If (_Docto.MonedaDR <> "MXN") Then
                        If Not String.IsNullOrEmpty(item.TipoCambioP) Then
                            tc = CType(item.TipoCambioP, Double)
                        End If
                    End If

                    ' Amounts are rounded to two decimals, for example 1500.4567 becomes 1500.46.
                    ' Math.Round by default rounds exact midpoints to the even digit. CDbl throws
                    ' if a value cannot be converted.
                    doc.ImpSaldoAnt = Math.Round(CDbl(_Docto.ImpSaldoAnt), 2)
                    doc.ImpPagado = Math.Round(CDbl(_Docto.ImpPagado), 2)
                    doc.ImpSaldoInsoluto = Math.Round(CDbl(_Docto.ImpSaldoInsoluto), 2)

                    ' New business objects are created for every document, so each one costs a
                    ' series lookup and an operation lookup.
                    Dim boOperacion As New CLS_OperacionBAL
                    Dim boserie As New CLS_SerieBAL
                    Dim serie As CLS_SerieInfo = boserie.GetSeriesBySerie(_Docto.Serie)
                    ' The operation is located by the document's Serie together with its Id, so
                    ' both must identify a stored operation.
                    Dim opInfo As CLS_OperacionInfo = boOperacion.GetOperacion(serie, _Docto.Id)
                    Dim EsDeImpuesto As Boolean = False
                    EsDeImpuesto = boOperacion.EsObjetoImpuesto(opInfo)

                    ' A taxable source operation marks the document with "02" and carries that
                    ' operation's tax summary. Otherwise it is marked "01" with no taxes. The
                    ' values are written onto _Docto first and then copied to doc.
                    If EsDeImpuesto = True Then
                        _Docto.ObjetoImpDR = "02"
                        _Docto.ImpuestosDR = boOperacion.GetResumenImpuestos(opInfo)
                    Else
                        _Docto.ObjetoImpDR = "01"
                        _Docto.ImpuestosDR = Nothing
                    End If
                    doc.ObjetoImpDR = _Docto.ObjetoImpDR
                    doc.ImpuestosDR = _Docto.ImpuestosDR


                    pago.Documentos.Add(doc)

                    ' A tax block is added to pago.Impuestos for each taxable document, so a
                    ' payment with three taxable documents gains three blocks here before its own
                    ' taxes are appended.
                    If _Docto.ImpuestosDR IsNot Nothing Then
                        Dim _Impuestos As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                        _Impuestos.TotalImpuestosRetenidos = _Docto.ImpuestosDR.TotalImpuestosRetenidos
                        _Impuestos.TotalImpuestosTrasladados = _Docto.ImpuestosDR.TotalImpuestosTraslados
                        _Impuestos.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                        ' Retenciones, and Traslados below, must be non-null whenever ImpuestosDR
                        ' is set. No catch exists in this method, so a null container surfaces to
                        ' the caller as a NullReferenceException.
                        For Each ret As CFDLib.Entities.Cfd40.Retencion In _Docto.ImpuestosDR.Retenciones.Retencion
                            Dim Retencion As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                            Retencion.Impuesto = ret.Impuesto
                            Retencion.Importe = ret.Importe
                            _Impuestos.Retenciones.Add(Retencion)
                        Next

                        _Impuestos.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                        ' Each transferred tax keeps its base, tax, factor type, rate and amount
                        ' unchanged.
                        For Each tras As CFDLib.Entities.Cfd40.Traslado In _Docto.ImpuestosDR.Traslados.Traslado
                            Dim Traslado As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                            Traslado.Base = tras.Base
                            Traslado.Impuesto = tras.Impuesto
                            Traslado.TipoFactor = tras.TipoFactor
                            Traslado.TasaOCuota = tras.TasaOCuota
                            Traslado.Importe = tras.Importe
                            _Impuestos.Traslados.Add(Traslado)
                        Next

                        pago.Impuestos.Add(_Impuestos)

                    End If

                Next

                ' Payment-level taxes from the input are appended after the per-document blocks.
                ' They are copied field by field without recalculation, and a Nothing Impuestos
                ' list on the input payment throws.
                For Each item2 As Facturak.EntityObjects.Complementos.CLS_Impuestos In item.Impuestos

                    Dim _Impuestos As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                    _Impuestos.TotalImpuestosRetenidos = item2.TotalImpuestosRetenidos
                    _Impuestos.TotalImpuestosTrasladados = item2.TotalImpuestosTrasladados
                    _Impuestos.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                    For Each _Retencion As Facturak.EntityObjects.Complementos.CLS_Retencion In item2.Retenciones
                        Dim d As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                        d.Impuesto = _Retencion.Impuesto
                        d.Importe = _Retencion.Importe
                        _Impuestos.Retenciones.Add(d)
                    Next
                    _Impuestos.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                    For Each _Traslado As Facturak.EntityObjects.Complementos.CLS_Traslado In item2.Traslados
                        Dim dd As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                        dd.Base = _Traslado.Base
                        dd.Impuesto = _Traslado.Impuesto
                        dd.TipoFactor = _Traslado.TipoFactor
                        dd.TasaOCuota = _Traslado.TasaOCuota
                        dd.Importe = _Traslado.Importe
                        _Impuestos.Traslados.Add(dd)
                    Next
                    pago.Impuestos.Add(_Impuestos)

                Next

                ' The payment is added only after all of its documents and taxes are attached.
                ListPagoCFD.Add(pago)
            Next

            Return ListPagoCFD
        End Function

#End Region

        ''' <summary>
        ''' Returns an unsaved operation prepared for a payment receipt: fixed currency, zero
        ''' totals, a single "Pago" detail line and the receiver data passed in. As a side effect it
        ''' may create and save a payment series. The optional OperacionInfo supplies only the
        ''' export code and the observation and extra fields.
        ''' </summary>
        Public Function CreateOperacionPago(ByVal CodigoPostal As String, ByVal RFC As String, ByVal RazonSocial As String, ByVal ResidenciaFiscal As String, ByVal NumRegIdTrib As String,
                                            ByVal UUIDCFDIRelacionado As String, Optional ByVal NoDeControl As String = "", Optional ByVal OperacionInfo As CLS_OperacionInfo = Nothing, Optional ByVal SeriePago As String = "") As CLS_OperacionInfo

            Dim newOperacion As New CLS_OperacionInfo
            Dim newSerie As New CLS_SerieInfo
            Dim boSerie As New CLS_SerieBAL
            ' Configuration is loaded fresh here instead of using gGeneralConfig.
            Dim ConfigInfo As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Dim boGrlConfig As New CLS_GeneralConfigBAL
            'getConfiguracion
            ConfigInfo = boGrlConfig.LoadGeneralConfiguracion

            ' An empty configured payment series name falls back to "PAG". The fallback changes
            ' only this in-memory copy.
            If (String.IsNullOrEmpty(ConfigInfo.SeriePAGDefault)) Then
                ConfigInfo.SeriePAGDefault = "PAG"
            End If

            'Validar si existe serie PAG, sino hay, crear una y obtener el folio
            For Each p As CLS_SerieInfo In boSerie.GetSeries()
                ' Names are compared case-insensitively, so a stored "pag" matches "PAG". A name
                ' match counts only if its receipt type is Pago, and the first such series wins.
                If String.Compare(p.Serie, ConfigInfo.SeriePAGDefault, True) = 0 Then
                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(CType(p.OperationType, Integer)).TipoCfd = CoreFoundation.CFDI.eTipoCFD.Pago Then
                        newSerie = p
                        Exit For
                    End If
                End If
            Next

            ' Without a match, Serie keeps its constructor default. Comparing Nothing with "" is
            ' True in Visual Basic, so either an empty or an unset name leads into creation.
            If newSerie.Serie = "" Then
                Dim boTipoOperacion As New CLS_TipoOperacionBAL
                Dim TipoOperacion As CLS_TipoOperacionInfo = boTipoOperacion.GetTipoOperacionByTypeCFD(CoreFoundation.CFDI.eTipoCFD.Pago)

                Dim boTipoComprobante As New CLS_TipoComprobanteBAL
                Dim TipoComprobante As New CLS_TipoComprobanteInfo
                TipoComprobante.TipoOperacion = TipoOperacion.Id
                TipoComprobante.TipoCfd = CoreFoundation.CFDI.eTipoCFD.Pago

                ' Looks for a receipt type linked to the Pago operation type. If none exists, no
                ' series is created and the returned operation has an empty series name.
                Dim ListComprobante As List(Of CLS_TipoComprobanteInfo) = boTipoComprobante.FindBy(TipoComprobante)
                If ListComprobante.Count > 0 Then
                    newSerie.Serie = ConfigInfo.SeriePAGDefault
                    newSerie.NextFolio = 1
                    newSerie.OperationType = ListComprobante(0).Id 'Pago 
                    newSerie.Active = True
                    newSerie.IsRetencion = False
                    newSerie.TimbraFactura = "1"
                    newSerie.OmitirFactura = False
                    newSerie.Folios = New List(Of CLS_FoliosInfo)
                    ' A new series gets a single folio range from 1 to 9999999 and starts at
                    ' NextFolio 1.
                    newSerie.Folios.Add(New CLS_FoliosInfo With {
                                        .ApprovalNumber = 1234,
                                        .ApprovalYear = 2017,
                                        .FirstFolio = 1,
                                        .LastFolio = 9999999,
                                        .SerialKey = "ABCD"
                                        })
                    ' Persists the new series so later calls find it in the lookup above.
                    boSerie.Save(newSerie, False)
                End If
            End If
            ' A caller-supplied series name overrides only the name. NextFolio and OperationType
            ' still come from the series found or created above.
            If Not String.IsNullOrEmpty(SeriePago) Then
                newSerie.Serie = SeriePago
            End If
            If Not String.IsNullOrEmpty(NoDeControl) Then
                newOperacion.NumeroControl = NoDeControl
            End If
            newOperacion.FechaFactura = Now
            ' Takes the series' next folio without incrementing it. Advancing the folio is left to
            ' whatever saves the operation.
            newOperacion.FolioNumber = newSerie.NextFolio
            newOperacion.FolioSerie = newSerie.Serie
            newOperacion.Subtotal = 0
            newOperacion.Moneda = "XXX"
            newOperacion.TotalImporte = 0
            ' The receipt type is resolved again from the series' OperationType, which is the Id
            ' of the receipt type found or created above.
            newOperacion.TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobante(CType(newSerie.OperationType, Integer))

            newOperacion.ExpedidoEn = New CLS_SurcursalInfo
            newOperacion.ExpedidoEn.CodigoPostal = CodigoPostal
            newOperacion.Serie = newSerie


            ' A non-empty UUID text marks this operation as a relation of type "04".
            ' Convert2Comprobante40 later splits the same text on commas into separate UUIDs.
            If UUIDCFDIRelacionado <> "" Then

                newOperacion.TipoRelacionCFDIRelacionado = "04" 'Sustitucion de los CFDI previos
                newOperacion.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If

            ' Only RFC and name are set on the receiver. Convert2Comprobante40 also trims the
            ' receiver's postal code and tax regime, which the caller must supply.
            newOperacion.Receptor = New CLS_ClienteInfo
            newOperacion.Receptor.Rfc = RFC
            newOperacion.Receptor.RazonSocial = RazonSocial

            newOperacion.ResidenciaFiscal = ResidenciaFiscal
            newOperacion.NumRegIdTrib = NumRegIdTrib
            newOperacion.UsoCFDI = "CP01"

            ' Inherits the export code from the source operation when it has one; otherwise uses
            ' "01".
            If OperacionInfo Is Nothing OrElse String.IsNullOrEmpty(OperacionInfo.ExportacionSAT) Then
                newOperacion.ExportacionSAT = "01"
            Else
                newOperacion.ExportacionSAT = OperacionInfo.ExportacionSAT
            End If

            newOperacion.Detalle = New List(Of CLS_OperacionDetalleInfo)
            ' Exactly one zero-valued detail line is added, matching the single concept that
            ' Convert2Comprobante40 reads from Detalle(0).
            newOperacion.Detalle.Add(New CLS_OperacionDetalleInfo With {
                                        .ClaveProdServ = "84111506",
                                        .Cantidad = 1,
                                        .ClaveUnidad = "ACT",
                                        .Descripcion = "Pago",
                                        .ValorUnitario = 0,
                                        .Importe = 0,
                                        .ObjetoImp = "01"
                                        })

            ' Free-text, extra numeric, tip, grand total and client id values are carried over
            ' only when a source operation is given; otherwise they keep their defaults.
            If OperacionInfo IsNot Nothing Then
                newOperacion.Observaciones1 = OperacionInfo.Observaciones1
                newOperacion.Observaciones2 = OperacionInfo.Observaciones2
                newOperacion.Observaciones3 = OperacionInfo.Observaciones3
                newOperacion.Observaciones4 = OperacionInfo.Observaciones4
                newOperacion.Observaciones5 = OperacionInfo.Observaciones5
                newOperacion.Observaciones6 = OperacionInfo.Observaciones6
                newOperacion.Observaciones7 = OperacionInfo.Observaciones7
                newOperacion.Observaciones8 = OperacionInfo.Observaciones8
                newOperacion.Observaciones9 = OperacionInfo.Observaciones9
                newOperacion.Observaciones10 = OperacionInfo.Observaciones10
                newOperacion.ExtraNumerico1 = OperacionInfo.ExtraNumerico1
                newOperacion.ExtraNumerico2 = OperacionInfo.ExtraNumerico2
                newOperacion.ExtraNumerico3 = OperacionInfo.ExtraNumerico3
                newOperacion.ExtraNumerico4 = OperacionInfo.ExtraNumerico4
                newOperacion.ExtraNumerico5 = OperacionInfo.ExtraNumerico5
                newOperacion.ExtraNumerico6 = OperacionInfo.ExtraNumerico6
                newOperacion.ExtraNumerico7 = OperacionInfo.ExtraNumerico7
                newOperacion.ExtraNumerico8 = OperacionInfo.ExtraNumerico8
                newOperacion.ExtraNumerico9 = OperacionInfo.ExtraNumerico9
                newOperacion.ExtraNumerico10 = OperacionInfo.ExtraNumerico10

                newOperacion.Propina = OperacionInfo.Propina
                newOperacion.GranTotal = OperacionInfo.GranTotal
                newOperacion.IDCliente = OperacionInfo.IDCliente
            End If

            ' Nothing about the operation itself is saved here; the caller receives it ready for
            ' further processing.
            Return newOperacion
        End Function

    End Class
End Namespace
