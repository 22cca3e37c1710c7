' Builds an in-memory payment record, with one related document, from an invoice operation for an
' immediate payment, and passes a traslado update through to the data-access object. Amounts are
' computed as doubles and turned into two-decimal strings with commas removed. For currencies
' other than MXN or PESOS they are then divided by the exchange rate. A type "07" related CFDI
' reduces the amount by the credits already applied to the operation. Tip totals and the grand
' total are filled only when the global client payment type is not Ninguno.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


#Region "Procedimientos Implementados"

    ''' <summary>
    ''' Delegates straight to the data-access object and returns its result unchanged.
    ''' </summary>
    Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
        Return _RecepcionPagosDAO.Update6(Traslado)
    End Function

#Region "Pagos"

    ''' <summary>
    ''' Nothing is saved here; the only data read is the list of relations already applied, and the
    ''' caller receives the payment holding its single document.
    ''' </summary>
    Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As CLS_Pago
        Dim pago As New CLS_Pago
        Dim doctorelacionado As New CLS_DoctoRelacionado
        ' Stays 0 and is copied into the related document, so the document gets no operation id
        ' from this method.
        Dim operacionId As Integer = 0
        Dim tmpImporte As Double = 0.0
        Dim hayCreditoDisponible As Boolean = False
        Dim totalAplicado As Double
        Dim Importe As Double = 0.0
        Importe = Operation.TotalImporte
        pago.CuentaPago = Operation.CveCtaContablePago
        pago.FechaPago = Operation.FechaFactura.ToString("yyyy-MM-ddTHH:mm:ss")

        pago.FormaDePagoP = Operation.FormaPago
        pago.MonedaP = Operation.Moneda
        ' Blank only for an exact, case-sensitive "MXN" match; otherwise the operation's rate,
        ' which the currency check below divides by.
        pago.TipoCambioP = IIf(Operation.Moneda = "MXN", "", Operation.Paridad)
        If Operation.TipoRelacionCFDIRelacionado = "07" AndAlso Not Operation.UUIDCFDIRelacionado = "" Then

            hayCreditoDisponible = True
            Dim bal As New CLS_DocumentoRelacionBAL
            ' Sums every applied relation's Monto; an empty list leaves the total at 0, so the
            ' amount is not reduced.
            Dim Aplicados As List(Of CLS_DocumentoRelacionInfo) = bal.GetDocumentoRelacionTable(Operation.BookId, Operation.Id)
            For Each i In Aplicados
                totalAplicado = totalAplicado + i.Monto
            Next
            tmpImporte = Importe - totalAplicado
            ' E.g. Importe 1000, applied 300 and tip 50 give 700 plus 50, written "750.00"; N2
            ' formatting inserts group separators, and Replace strips them where the culture
            ' groups with commas, so 1234.5 becomes "1234.50".
            pago.Monto = IIf(Operation.Propina > 0, (tmpImporte + Convert.ToDouble(Operation.Propina)).ToString("N2").Replace(",", ""), tmpImporte.ToString("N2").Replace(",", ""))
        Else
            pago.Monto = IIf(Operation.Propina > 0, (Importe + Convert.ToDouble(Operation.Propina)).ToString("N2").Replace(",", ""), Importe.ToString("N2").Replace(",", ""))
        End If
        ' Compared without regard to case, so "mxn" or "Pesos" also skip conversion; e.g. Monto
        ' "750.00" at rate 20 becomes 37.5.
        If String.Compare(pago.MonedaP, "MXN", True) <> 0 AndAlso String.Compare(pago.MonedaP, "PESOS", True) <> 0 Then
            ' A blank or zero rate leaves the amount undivided.
            If pago.TipoCambioP <> "" AndAlso pago.TipoCambioP <> 0 Then
                pago.Monto = (pago.Monto / pago.TipoCambioP)
            End If
        End If
        pago.IsGenerated = 0
        pago.RFC = Operation.Receptor.Rfc
        pago.ComprobanteId = Operation.CfdId
        pago.ComprobanteBookId = Operation.CfdBookId
        doctorelacionado.OperacionId = operacionId
        doctorelacionado.IdDocumento = Operation.UUID
        doctorelacionado.Serie = Operation.FolioSerie
        doctorelacionado.Folio = Operation.FolioNumber
        doctorelacionado.MonedaDR = Operation.Moneda
        doctorelacionado.TipoCambioDR = IIf(Operation.Moneda = "MXN", "", Operation.Paridad)
        ' Unlike TipoCambioDR, this falls back to "1" rather than blank for pesos.
        doctorelacionado.TipoCambioFactura = IIf(Operation.Moneda = "MXN", "1", Operation.Paridad)
        doctorelacionado.MetodoDePagoDR = Operation.MetodoPago
        ' The previous balance is the amount still owed plus the tip: the amount left after the
        ' credit already applied, else the full amount.
        Dim saldoAnterior As Double = If(hayCreditoDisponible, tmpImporte, Importe)
        doctorelacionado.ImpSaldoAnt = IIf(Operation.Propina > 0, (saldoAnterior + Convert.ToDouble(Operation.Propina)).ToString("N2").Replace(",", ""), saldoAnterior.ToString("N2").Replace(",", ""))
        doctorelacionado.PropinaAnt = Operation.ExtraNumerico1
        ' PropinaPagada is set whether or not a credit note applies.
        doctorelacionado.PropinaPagada = IIf(Operation.ExtraNumerico1 > 0, Operation.ExtraNumerico1.ToString("N2").Replace(",", ""), 0)
        If hayCreditoDisponible Then
            doctorelacionado.ImpPagado = IIf(Operation.Propina > 0, (tmpImporte + Convert.ToDouble(Operation.Propina)).ToString("N2").Replace(",", ""), tmpImporte.ToString("N2").Replace(",", ""))
        Else
            doctorelacionado.ImpPagado = IIf(Operation.Propina > 0, (Importe + Convert.ToDouble(Operation.Propina)).ToString("N2").Replace(",", ""), Importe.ToString("N2").Replace(",", ""))
        End If

        If String.Compare(doctorelacionado.MonedaDR, "MXN", True) <> 0 AndAlso String.Compare(doctorelacionado.MonedaDR, "PESOS", True) <> 0 Then
            If doctorelacionado.TipoCambioDR <> "" AndAlso doctorelacionado.TipoCambioDR <> 0 Then
                doctorelacionado.ImpSaldoAnt = (doctorelacionado.ImpSaldoAnt / doctorelacionado.TipoCambioDR)
                doctorelacionado.ImpPagado = (doctorelacionado.ImpPagado / doctorelacionado.TipoCambioDR)
                ' The tip fields and Importe are converted only under this setting, so the grand
                ' total built below uses converted values.
                If gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Ninguno Then
                    doctorelacionado.PropinaAnt = (doctorelacionado.PropinaAnt / doctorelacionado.TipoCambioDR)
                    doctorelacionado.PropinaPagada = (doctorelacionado.PropinaPagada / doctorelacionado.TipoCambioDR)
                    Importe = (Importe / doctorelacionado.TipoCambioDR)
                End If
            End If
        End If
        ' ImpPagado equals ImpSaldoAnt, with or without credit applied, so the balance is 0.
        doctorelacionado.ImpSaldoInsoluto = doctorelacionado.ImpSaldoAnt - doctorelacionado.ImpPagado
        If gGeneralConfig.TipoPagoClientes <> CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Ninguno Then
            doctorelacionado.PropinaInsoluto = CDbl(doctorelacionado.PropinaAnt).ToString("N2").Replace(",", "") - CDbl(doctorelacionado.PropinaPagada).ToString("N2").Replace(",", "")
            ' Uses Importe, the full operation total and not the amount left after credit; e.g.
            ' Importe 1000 and tip 50 give 1050.
            doctorelacionado.GranTotal = Importe + CDbl(doctorelacionado.PropinaAnt).ToString("N2").Replace(",", "")
            pago.TotalPropina = Operation.ExtraNumerico1.ToString("N2").Replace(",", "")
            pago.GranTotalPago = CDbl(doctorelacionado.GranTotal).ToString("N2").Replace(",", "")
        End If

        ' A fresh CLS_Pago may have no list, so one is created before the document is added.
        If pago.Documentos Is Nothing Then
            pago.Documentos = New List(Of CLS_DoctoRelacionado)
        End If
        pago.Documentos.Add(doctorelacionado)

        Return pago
    End Function
#End Region

#End Region

End Class
End Namespace
