' Converts the application's payment entities into the CFD library's payment-complement entities,
' and builds the header of a new payment operation. ConvertPagotoCFDPago40 copies each payment and
' its related documents. It finds each related invoice by UUID, or else by serie and folio, gets
' that invoice's tax summary for the amount paid through CLS_OperacionBAL, and merges those taxes
' into one block per payment. CreateOperacionPago finds the payment serie named in the general
' configuration, creating and saving it when missing, then fills a CLS_OperacionInfo with receptor
' data, one fixed concept line and optional extra fields from the caller. The conversion also
' writes ObjetoImpDR and ImpuestosDR back onto the caller's related-document objects.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Xml.Serialization

Namespace BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL
#Region "Convert Entities"
        ''' <summary>
        ''' Builds one library payment per input payment, in the same order, each holding its
        ''' related documents and its tax blocks. Any exception raised inside, including the
        ''' validation errors below, is rethrown as a new Exception whose message is prefixed with
        ''' "ConvertPagotoCFDPago40: ". Only the message is kept; the inner exception is not
        ''' attached.
        ''' </summary>
        Public Function ConvertPagotoCFDPago40(ByVal PagoList As List(Of EntityObjects.Complementos.CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

            Try
                Dim _ListaPagos As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)

                For Each p As EntityObjects.Complementos.CLS_Pago In PagoList
                    Dim _pago As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                    _pago.FechaPago = p.FechaPago
                    _pago.FormaDePagoP = p.FormaDePagoP
                    _pago.MonedaP = p.MonedaP
                    _pago.TipoCambioP = p.TipoCambioP
                    _pago.Monto = p.Monto
                    _pago.NumOperacion = p.NumOperacion
                    _pago.RfcEmisorCtaOrd = p.RfcEmisorCtaOrd
                    _pago.NomBancoOrdExt = p.NomBancoOrdExt
                    _pago.CtaOrdenante = p.CtaOrdenante
                    _pago.RfcEmisorCtaBen = p.RfcEmisorCtaBen
                    _pago.CtaBeneficiario = p.CtaBeneficiario
                    _pago.TipoCadPago = p.TipoCadPago
                    _pago.CertPago = p.CertPago
                    _pago.CadPago = p.CadPago
                    _pago.SelloPago = p.SelloPago
                    _pago.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                    _pago.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)

                    ' Holds the merged taxes of all related documents of the current payment. It
                    ' is created only when the first document with taxes appears, so a payment
                    ' whose documents have no taxes gets no merged block.
                    Dim impuestos As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos = Nothing

                    For Each d As EntityObjects.Complementos.CLS_DoctoRelacionado In p.Documentos
                        ' A blank UUID on any related document stops the whole conversion, not
                        ' just this document.
                        If String.IsNullOrWhiteSpace(d.IdDocumento) Then
                            Throw New System.Exception($"No se agrego el UUID para el documento relaccionado con folio '{d.Folio}'")
                        End If

                        Dim _doctoRelacionado As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                        _doctoRelacionado.IdDocumento = d.IdDocumento
                        _doctoRelacionado.Serie = d.Serie
                        _doctoRelacionado.Folio = d.Folio
                        _doctoRelacionado.MonedaDR = d.MonedaDR
                        _doctoRelacionado.TipoCambioDR = d.TipoCambioDR
                        _doctoRelacionado.MetodoDePagoDR = d.MetodoDePagoDR
                        _doctoRelacionado.NumParcialidad = d.NumParcialidad

                        If d.MonedaDR <> "MXN" AndAlso Not String.IsNullOrEmpty(p.TipoCambioP) Then
                            Dim _tcp As Double = CDbl(p.TipoCambioP)
                        End If

                        ' Math.Round on a Decimal with no mode uses banker's rounding: 10.125
                        ' becomes 10.12, while 10.135 becomes 10.14. The two balances keep 2
                        ' decimals, and the paid amount keeps 6.
                        _doctoRelacionado.ImpSaldoAnt = Math.Round(CDec(d.ImpSaldoAnt), 2)
                        _doctoRelacionado.ImpPagado = Math.Round(CDec(d.ImpPagado), 6)
                        _doctoRelacionado.ImpSaldoInsoluto = Math.Round(CDec(d.ImpSaldoInsoluto), 2)
                        'validar que tenga el objeto imp maximo 02 o 03
                        Dim _operationBAL As New CLS_OperacionBAL
                        Dim _comprobanteBAL As New CLS_ComprobanteBAL
                        Dim serieBAL As New CLS_SerieBAL
                        Dim _serieInfo As CLS_SerieInfo
                        Dim _movimiento As CLS_ComprobanteInfo

                        ' The serie lookup runs before the UUID lookup even though its result is
                        ' used only by the serie/folio fallback and the error message below.
                        _serieInfo = serieBAL.GetSeriesBySerie(d.Serie)
                        ' The UUID is tried first and serie plus folio second. If neither finds a
                        ' stored invoice, the exception names all three values.
                        _movimiento = _comprobanteBAL.GetComprobanteByUUID(d.IdDocumento)
                        If _movimiento Is Nothing Then
                            _movimiento = _comprobanteBAL.GetComprobanteBySerieFolio(_serieInfo.Serie, d.Folio)
                            If _movimiento Is Nothing Then
                                Throw New System.Exception($"El documento relacionado con [UUID:{d.IdDocumento}] [Serie:{_serieInfo.Serie}] [Folio:{d.Folio}] no se encuentra en el sistema")
                            End If
                        End If

                        ' The tax summary comes from the stored invoice XML and its version,
                        ' scaled by the rounded paid amount. It is assigned to the caller's entity
                        ' d, so the input list is changed too.
                        d.ImpuestosDR = _operationBAL.GetResumenImpuestos(_movimiento.CFDXML, _movimiento.Version, CDec(_doctoRelacionado.ImpPagado))

                        ' "01" is chosen only when both collections exist, both are empty and both
                        ' totals are zero. If either Traslados or Retenciones is Nothing, the test
                        ' fails and the document gets "02" with its summary kept.
                        If d.ImpuestosDR.Traslados IsNot Nothing AndAlso
                           d.ImpuestosDR.Traslados.Traslado.Count = 0 AndAlso
                           d.ImpuestosDR.TotalImpuestosTraslados = 0 AndAlso
                           d.ImpuestosDR.Retenciones IsNot Nothing AndAlso
                           d.ImpuestosDR.Retenciones.Retencion.Count = 0 AndAlso
                           d.ImpuestosDR.TotalImpuestosRetenidos = 0 Then
                            d.ObjetoImpDR = "01"
                            d.ImpuestosDR = Nothing
                        Else
                            d.ObjetoImpDR = "02"
                        End If

                        _doctoRelacionado.ObjetoImpDR = d.ObjetoImpDR
                        ' The library document points at the same summary object as d, so the
                        ' in-place rounding of retention amounts below also shows in this
                        ' document's own retentions.
                        _doctoRelacionado.ImpuestosDR = d.ImpuestosDR

                        _pago.Documentos.Add(_doctoRelacionado)

                        If d.ImpuestosDR IsNot Nothing Then
                            If impuestos Is Nothing Then
                                impuestos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                            End If

                            ' Each document's totals are rounded to the configured number of CFD
                            ' decimals, away from zero, before being summed. With 2 decimals,
                            ' 0.125 becomes 0.13. These totals are added as they are, without
                            ' dividing by TipoCambioDR as the per-tax lines below do.
                            impuestos.TotalImpuestosRetenidos += Math.Round(d.ImpuestosDR.TotalImpuestosRetenidos, CInt(gGeneralConfig.NoDecimalesCFD), MidpointRounding.AwayFromZero)
                            impuestos.TotalImpuestosTrasladados += Math.Round(d.ImpuestosDR.TotalImpuestosTraslados, CInt(gGeneralConfig.NoDecimalesCFD), MidpointRounding.AwayFromZero)


                            'consolidar impuestos
                            If impuestos.Retenciones Is Nothing Then
                                ' Retentions are merged by Impuesto alone. Each source amount is
                                ' first rounded in place to 2 decimals, then divided by
                                ' TipoCambioDR and rounded to 2 again. Example: 16.004 becomes
                                ' 16.00, and with TipoCambioDR 20 it adds 0.80.
                                impuestos.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                            End If
                            For Each _retencion In d.ImpuestosDR.Retenciones.Retencion
                                _retencion.Importe = Math.Round(_retencion.Importe, 2, MidpointRounding.AwayFromZero)
                                Dim _retIndex As Integer = -1
                                ' FindIndex returns -1 when no merged retention with this Impuesto
                                ' exists yet, which picks the Else branch that creates one.
                                _retIndex = impuestos.Retenciones.FindIndex(Function(reten) reten.Impuesto = _retencion.Impuesto)
                                If _retIndex >= 0 Then
                                    'existe el impuesto consolidado por lo que se suma
                                    impuestos.Retenciones(_retIndex).Importe += Math.Round(_retencion.Importe / d.TipoCambioDR, 2, MidpointRounding.AwayFromZero)
                                Else
                                    'no existe el impuesto consolidado
                                    Dim _retencionNew As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                                    With _retencionNew
                                        .Impuesto = _retencion.Impuesto
                                        .Importe = (Math.Round(_retencion.Importe / d.TipoCambioDR, 2, MidpointRounding.AwayFromZero))
                                    End With
                                    impuestos.Retenciones.Add(_retencionNew)
                                End If
                            Next

                            ' Transfers are merged only when Impuesto, TasaOCuota and TipoFactor
                            ' all match, so the same tax at two rates stays as two lines.
                            If impuestos.Traslados Is Nothing Then
                                impuestos.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                            End If
                            For Each _traslado In d.ImpuestosDR.Traslados.Traslado
                                Dim _trasIndex As Integer = -1
                                _traslado.Importe = _traslado.Importe
                                _trasIndex = impuestos.Traslados.FindIndex(Function(reten) reten.Impuesto = _traslado.Impuesto AndAlso reten.TasaOCuota = _traslado.TasaOCuota AndAlso reten.TipoFactor = _traslado.TipoFactor)
                                If _trasIndex >= 0 Then
                                    'existe el impuesto consolidado por lo que se suma
                                    impuestos.Traslados(_trasIndex).Base += Math.Round(_traslado.Base / d.TipoCambioDR, 10, MidpointRounding.AwayFromZero)
                                    impuestos.Traslados(_trasIndex).Importe += Math.Round(_traslado.Importe / d.TipoCambioDR, 10, MidpointRounding.AwayFromZero)
                                Else
                                    'no existe el impuesto consolidado
                                    Dim _traslNew As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                                    With _traslNew
                                        .Base = Math.Round(_traslado.Base / d.TipoCambioDR, 10, MidpointRounding.AwayFromZero)
                                        .Impuesto = _traslado.Impuesto
                                        .TipoFactor = _traslado.TipoFactor
                                        .TasaOCuota = _traslado.TasaOCuota
                                        ' A new line's amount is rounded to 6 decimals before the
                                        ' division by TipoCambioDR. A line that is added to an
                                        ' existing merged line is not rounded first.
                                        .Importe = Math.Round(_traslado.Importe, 6, MidpointRounding.AwayFromZero)

                                    End With
                                    _traslNew.Importe = Math.Round(_traslNew.Importe / d.TipoCambioDR, 10, MidpointRounding.AwayFromZero)
                                    impuestos.Traslados.Add(_traslNew)
                                End If
                            Next

                        End If

                    Next

                    ' Only transfers need this last rounding, because merged retentions were
                    ' already kept at 2 decimals.
                    If Not IsNothing(impuestos) Then
                        For Each t In impuestos.Traslados
                            t.Base = Math.Round(t.Base, 6, MidpointRounding.AwayFromZero)
                            t.Importe = Math.Round(t.Importe, 6, MidpointRounding.AwayFromZero)
                        Next
                        ' The computed block is placed first in the payment's Impuestos, ahead of
                        ' any blocks copied from the input below.
                        _pago.Impuestos.Add(impuestos)
                    End If

                    ' Tax blocks already present on the input payment are copied field by field
                    ' with no recalculation or rounding. A payment can therefore end up with the
                    ' computed block plus these copies.
                    For Each _itemImp In p.Impuestos
                        Dim _nuevoImpuesto As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                        _nuevoImpuesto.TotalImpuestosRetenidos = _itemImp.TotalImpuestosRetenidos
                        _nuevoImpuesto.TotalImpuestosTrasladados = _itemImp.TotalImpuestosTrasladados
                        _nuevoImpuesto.TotalImpuestosTrasladados = _itemImp.TotalImpuestosTrasladados
                        _nuevoImpuesto.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                        For Each _itemRet In _itemImp.Retenciones
                            Dim _nuevaRet As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                            _nuevaRet.Impuesto = _itemRet.Impuesto
                            _nuevaRet.Importe = _itemRet.Importe
                            _nuevoImpuesto.Retenciones.Add(_nuevaRet)
                        Next

                        _nuevoImpuesto.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                        For Each _itemTras As EntityObjects.Complementos.CLS_Traslado In _itemImp.Traslados
                            Dim _trasNuevo As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                            _trasNuevo.Base = _itemTras.Base
                            _trasNuevo.Impuesto = _itemTras.Impuesto
                            _trasNuevo.TipoFactor = _itemTras.TipoFactor
                            _trasNuevo.TasaOCuota = _itemTras.TasaOCuota
                            _trasNuevo.Importe = _itemTras.Importe
                            _nuevoImpuesto.Traslados.Add(_trasNuevo)
                        Next
                        _pago.Impuestos.Add(_nuevoImpuesto)
                    Next

                    _ListaPagos.Add(_pago)
                Next
                Return _ListaPagos

            Catch ex As Exception
                Throw New Exception($"ConvertPagotoCFDPago40: {ex.Message}")
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Returns a filled operation object and does not save it. The only thing written to
        ''' storage is a payment serie, and only when none exists yet. The optional arguments
        ''' override the serie name, set the control number and copy extra fields from an existing
        ''' operation.
        ''' </summary>
        Public Function CreateOperacionPago(ByVal CodigoPostal As String,
                                            ByVal RFC As String,
                                            ByVal RazonSocial As String,
                                            ByVal ResidenciaFiscal As String,
                                            ByVal NumRegIdTrib As String,
                                            ByVal UUIDCFDIRelacionado As String,
                                            Optional ByVal NoDeControl As String = "",
                                            Optional ByVal OperacionInfo As CLS_OperacionInfo = Nothing,
                                            Optional ByVal SeriePago As String = "",
                                            Optional RegimenFiscalReceptor As String = "",
                                            Optional CodigoPostalDomFiscalReceptor As String = "") As CLS_OperacionInfo

            Dim _operacionInfo As New CLS_OperacionInfo
            Dim _serieInfo As New CLS_SerieInfo
            Dim _serieBAL As New CLS_SerieBAL
            Dim GeneralConfig As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Dim _generalConfigBAL As New CLS_GeneralConfigBAL

            ' The configuration is loaded on every call. The "PAG" fallback is set only on this
            ' loaded object and is not saved here.
            GeneralConfig = _generalConfigBAL.LoadGeneralConfiguracion

            If String.IsNullOrEmpty(GeneralConfig.SeriePAGDefault) Then
                GeneralConfig.SeriePAGDefault = "PAG"
            End If
            'Buscar serie, folio default
            For Each _serie In _serieBAL.GetSeries
                ' Compare with True ignores case, so a stored serie "pag" matches "PAG". The serie
                ' must also belong to a comprobante type of Pago, and the first such serie is
                ' used.
                If String.Compare(_serie.Serie, GeneralConfig.SeriePAGDefault, True) = 0 Then
                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(_serie.OperationType).TipoCfd = TypeCFD.Pago Then
                        _serieInfo = _serie
                        Exit For
                    End If
                End If
            Next

            ' In Visual Basic, a string equal to Nothing also compares equal to "", so a new serie
            ' with no name enters this branch. A serie is created only when a Pago comprobante
            ' type exists for the Pago operation type; otherwise the empty serie is used as it is.
            If _serieInfo.Serie = "" Then
                Dim _operBAL As New CLS_TipoOperacionBAL
                Dim _operInfo As CLS_TipoOperacionInfo = _operBAL.GetTipoOperacionByTypeCFD(TypeCFD.Pago)
                Dim _compBAL As New CLS_TipoComprobanteBAL
                Dim _compInfo As New CLS_TipoComprobanteInfo
                _compInfo.TipoOperacion = _operInfo.Id
                _compInfo.TipoCfd = TypeCFD.Pago
                Dim _listComp = _compBAL.FindBy(_compInfo)
                If (_listComp.Count > 0) Then
                    _serieInfo.Serie = GeneralConfig.SeriePAGDefault
                    _serieInfo.NextFolio = 1
                    _serieInfo.OperationType = _listComp(0).Id
                    _serieInfo.Active = True
                    _serieInfo.IsRetencion = False
                    _serieInfo.TimbraFactura = "1"
                    _serieInfo.OmitirFactura = False
                    _serieInfo.Folios = New List(Of CLS_FoliosInfo)
                    ' The new serie starts at folio 1 and allows folios up to 9999999.
                    _serieInfo.Folios.Add(New CLS_FoliosInfo With {.ApprovalNumber = 1234,
                                                                .ApprovalYear = 2017,
                                                                .FirstFolio = 1,
                                                                .LastFolio = 9999999,
                                                                .SerialKey = "ABCD"})
                    ' Saving it lets later calls find this serie in the loop above instead of
                    ' creating it again.
                    _serieBAL.Save(_serieInfo, False)
                End If
            End If
            ' Only the serie name is replaced. NextFolio and OperationType still come from the
            ' serie resolved above.
            If Not String.IsNullOrEmpty(SeriePago) Then
                _serieInfo.Serie = SeriePago
            End If
            ' Without a NoDeControl argument, NumeroControl is left at its default.
            If Not String.IsNullOrEmpty(NoDeControl) Then
                _operacionInfo.NumeroControl = NoDeControl
            End If

            ' The invoice date is the local time of this call. NextFolio is read here but not
            ' advanced.
            _operacionInfo.FechaFactura = Now
            _operacionInfo.FolioNumber = _serieInfo.NextFolio
            _operacionInfo.FolioSerie = _serieInfo.Serie
            _operacionInfo.Subtotal = 0
            ' The header carries zero amounts and a fixed currency code; the paid amounts go in
            ' the payment complement, not here.
            _operacionInfo.Moneda = "XXX"
            _operacionInfo.TotalImporte = 0
            _operacionInfo.TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobante(_serieInfo.OperationType)
            _operacionInfo.ExpedidoEn = New CLS_SurcursalInfo
            _operacionInfo.ExpedidoEn.CodigoPostal = CodigoPostal
            _operacionInfo.Serie = _serieInfo
            ' Because Nothing <> "" is False in Visual Basic, a Nothing UUID is treated like an
            ' empty one and no relation is set.
            If UUIDCFDIRelacionado <> "" Then
                _operacionInfo.TipoRelacionCFDIRelacionado = "04"
                _operacionInfo.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If

            _operacionInfo.Receptor = New CLS_ClienteInfo
            _operacionInfo.Receptor.Rfc = RFC
            _operacionInfo.Receptor.RazonSocial = RazonSocial
            _operacionInfo.Receptor.RegimenFiscalReceptor = RegimenFiscalReceptor
            ' Only the postal code of the receptor's fiscal address is filled in.
            _operacionInfo.Receptor.DomicilioFical = New CLS_DomicilioInfo With {.CodigoPostal = CodigoPostalDomFiscalReceptor}
            _operacionInfo.ResidenciaFiscal = ResidenciaFiscal
            _operacionInfo.NumRegIdTrib = NumRegIdTrib

            ' UsoCFDI depends on the configured CFDI version and stays unset for any other
            ' version. Under 4.0, ExportacionSAT starts as "01", though the copy from
            ' OperacionInfo below may replace it.
            If GeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                _operacionInfo.UsoCFDI = "P01"
            ElseIf GeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                _operacionInfo.UsoCFDI = "CP01"
                _operacionInfo.ExportacionSAT = "01"
            End If

            _operacionInfo.Detalle = New List(Of CLS_OperacionDetalleInfo)
            ' The operation always gets exactly one concept: quantity 1, zero value, and fixed
            ' product, unit and tax-object codes.
            _operacionInfo.Detalle.Add(New CLS_OperacionDetalleInfo With {.ClaveProdServ = "84111506",
                                                                          .Cantidad = 1,
                                                                          .ClaveUnidad = "ACT",
                                                                          .Descripcion = "Pago",
                                                                          .ValorUnitario = 0.0,
                                                                          .Importe = 0.0,
                                                                          .ObjetoImp = "01"})

            ' From the caller's operation, only the observations, the numeric extras, the tip,
            ' GranTotal and the client id are taken. All its other fields are ignored.
            If OperacionInfo IsNot Nothing Then
                _operacionInfo.Observaciones1 = OperacionInfo.Observaciones1
                _operacionInfo.Observaciones2 = OperacionInfo.Observaciones2
                _operacionInfo.Observaciones3 = OperacionInfo.Observaciones3
                _operacionInfo.Observaciones4 = OperacionInfo.Observaciones4
                _operacionInfo.Observaciones5 = OperacionInfo.Observaciones5
                _operacionInfo.Observaciones6 = OperacionInfo.Observaciones6
                _operacionInfo.Observaciones7 = OperacionInfo.Observaciones7
                _operacionInfo.Observaciones8 = OperacionInfo.Observaciones8
                _operacionInfo.Observaciones9 = OperacionInfo.Observaciones9
                _operacionInfo.Observaciones10 = OperacionInfo.Observaciones10
                _operacionInfo.ExtraNumerico1 = OperacionInfo.ExtraNumerico1
                _operacionInfo.ExtraNumerico2 = OperacionInfo.ExtraNumerico2
                _operacionInfo.ExtraNumerico3 = OperacionInfo.ExtraNumerico3
                _operacionInfo.ExtraNumerico4 = OperacionInfo.ExtraNumerico4
                _operacionInfo.ExtraNumerico5 = OperacionInfo.ExtraNumerico5
                _operacionInfo.ExtraNumerico6 = OperacionInfo.ExtraNumerico6
                _operacionInfo.ExtraNumerico7 = OperacionInfo.ExtraNumerico7
                _operacionInfo.ExtraNumerico8 = OperacionInfo.ExtraNumerico8
                _operacionInfo.ExtraNumerico9 = OperacionInfo.ExtraNumerico9
                _operacionInfo.ExtraNumerico10 = OperacionInfo.ExtraNumerico10
                _operacionInfo.Propina = OperacionInfo.Propina
                _operacionInfo.GranTotal = OperacionInfo.GranTotal
                _operacionInfo.IDCliente = OperacionInfo.IDCliente

                'obtener Exportacion de operacionInfo
                If String.IsNullOrEmpty(OperacionInfo.ExportacionSAT) Then
                    _operacionInfo.ExportacionSAT = "01"
                Else
                    _operacionInfo.ExportacionSAT = OperacionInfo.ExportacionSAT
                End If

            End If
            ' The caller is responsible for saving the returned operation and for advancing the
            ' serie's folio.
            Return _operacionInfo

        End Function

    End Class

End Namespace
