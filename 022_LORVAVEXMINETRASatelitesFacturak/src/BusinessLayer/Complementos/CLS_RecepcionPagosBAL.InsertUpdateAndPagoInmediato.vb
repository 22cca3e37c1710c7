' Three methods hand retention and transfer-tax records to the data-access object and return its
' integer result unchanged. InsPagoInmediato builds a payment and its single related document from
' an operation in memory and saves nothing. Operations linked to another CFDI with relation type
' "07" are charged only the remainder left after amounts already listed for them. The tip is added
' to the amount, and currencies other than pesos are divided by the exchange rate. The global
' TipoPagoClientes setting also turns on tip balances and grand totals.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
        Return _RecepcionPagosDAO.Update5(Retencion)
    End Function

    Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
        Return _RecepcionPagosDAO.Insert6(Traslado)
    End Function

    Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
        Return _RecepcionPagosDAO.Update6(Traslado)
    End Function

    ''' <summary>
    ''' Returns one Pago holding exactly one DoctoRelacionado; OperacionId stays 0, so whoever saves
    ''' it must assign the real id.
    ''' </summary>
    Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As CLS_Pago
        Dim Pago As New CLS_Pago
        Dim DoctoRelacionado As New CLS_DoctoRelacionado
        'Pago

        Dim OperacionId As Integer = 0
        Dim IsTwoPayment As Boolean = False
        Dim TotalComplemento As Double = 0

        Dim TotalImporte As Double = 0
        TotalImporte = Operation.TotalImporte

        Pago.CuentaPago = Operation.CveCtaContablePago
        Pago.FechaPago = Operation.FechaFactura.ToString("yyyy-MM-ddTHH:mm:ss")
        Pago.FormaDePagoP = Operation.FormaPago
        Pago.MonedaP = Operation.Moneda
        ' For MXN the rate is empty, which makes the currency division below skip this payment.
        Pago.TipoCambioP = IIf(Operation.Moneda = "MXN", "", Operation.Paridad)

        ' Remainder example: a total of 1000 with listed amounts of 400 and 250 gives
        ' TotalComplemento 350, which becomes the payment amount before any tip.
        If Operation.TipoRelacionCFDIRelacionado = "07" AndAlso Operation.UUIDCFDIRelacionado <> "" Then
            IsTwoPayment = True
            Dim BAL As New CLS_DocumentoRelacionBAL
            Dim ListaImporteParcial As Double = 0

            Dim DocumentoRelacionTable = BAL.GetDocumentoRelacionTable(Operation.BookId, Operation.Id)
            For Each DocumentoRelacion As CLS_DocumentoRelacionInfo In DocumentoRelacionTable
                ListaImporteParcial = ListaImporteParcial + DocumentoRelacion.Monto
            Next
            TotalComplemento = TotalImporte - ListaImporteParcial
            ' N2 rounds to two decimals and removing commas drops group separators, so 1234.5
            ' becomes "1234.50".
            Pago.Monto = IIf(Operation.Propina > 0, (TotalComplemento + Operation.Propina).ToString("N2").Replace(",", ""), TotalComplemento.ToString("N2").Replace(",", ""))
        Else
            Pago.Monto = IIf(Operation.Propina > 0, (TotalImporte + Operation.Propina).ToString("N2").Replace(",", ""), TotalImporte.ToString("N2").Replace(",", ""))
        End If

        ' The comparison ignores case and treats both "MXN" and "PESOS" as pesos; for example,
        ' 3500.00 at rate 17.5 becomes 200.
        If String.Compare(Pago.MonedaP, "MXN", True) <> 0 AndAlso String.Compare(Pago.MonedaP, "PESOS", True) <> 0 Then
            If Pago.TipoCambioP <> "" AndAlso CDbl(Pago.TipoCambioP) <> 0 Then
                Pago.Monto /= CDbl(Pago.TipoCambioP)
            End If
        End If
        Pago.IsGenerated = 0
        Pago.RFC = Operation.Receptor.Rfc
        Pago.ComprobanteId = Operation.CfdId
        Pago.ComprobanteBookId = Operation.CfdBookId

        'DoctoRelacionado
        DoctoRelacionado.OperacionId = OperacionId
        DoctoRelacionado.IdDocumento = Operation.UUID
        DoctoRelacionado.Serie = Operation.FolioSerie
        DoctoRelacionado.Folio = Operation.FolioNumber
        DoctoRelacionado.MonedaDR = Operation.Moneda
        DoctoRelacionado.TipoCambioDR = IIf(Operation.Moneda = "MXN", "", Operation.Paridad)
        ' Unlike TipoCambioDR, this field is "1" for MXN rather than empty.
        DoctoRelacionado.TipoCambioFactura = IIf(Operation.Moneda = "MXN", "1", Operation.Paridad)
        DoctoRelacionado.MetodoDePagoDR = Operation.MetodoPago

        ' The previous balance is the amount still owed plus tip: the remainder when earlier
        ' partial amounts exist, else the full total.
        Dim SaldoAnterior As Double = If(IsTwoPayment, TotalComplemento, TotalImporte)
        ' The tip is added here as in the payment amount, so ImpSaldoAnt matches ImpPagado and the
        ' unpaid balance below comes out to zero.
        DoctoRelacionado.ImpSaldoAnt = IIf(Operation.Propina > 0, (SaldoAnterior + Operation.Propina).ToString("N2").Replace(",", ""), SaldoAnterior.ToString("N2").Replace(",", ""))
        DoctoRelacionado.PropinaAnt = Operation.ExtraNumerico1
        ' The paid tip is set on both paths.
        DoctoRelacionado.PropinaPagada = IIf(Operation.ExtraNumerico1 > 0, Operation.ExtraNumerico1.ToString("N2").Replace(",", ""), 0)

        If IsTwoPayment Then
            DoctoRelacionado.ImpPagado = IIf(Operation.Propina > 0, (TotalComplemento + Operation.Propina).ToString("N2").Replace(",", ""), TotalComplemento.ToString("N2").Replace(",", ""))
        Else
            DoctoRelacionado.ImpPagado = IIf(Operation.Propina > 0, (TotalImporte + Operation.Propina).ToString("N2").Replace(",", ""), TotalImporte.ToString("N2").Replace(",", ""))
        End If

        ' Balance and paid amount share one divisor, so their difference stays consistent; tip
        ' fields and TotalImporte are converted only under TipoPagoClientes, keeping GranTotal in
        ' the same currency as its parts.
        If String.Compare(DoctoRelacionado.MonedaDR, "MXN", True) <> 0 AndAlso String.Compare(DoctoRelacionado.MonedaDR, "PESOS", True) <> 0 Then
            If DoctoRelacionado.TipoCambioDR <> "" AndAlso CDbl(DoctoRelacionado.TipoCambioDR) <> 0 Then
                DoctoRelacionado.ImpSaldoAnt /= CDbl(DoctoRelacionado.TipoCambioDR)
                DoctoRelacionado.ImpPagado /= CDbl(DoctoRelacionado.TipoCambioDR)
                If MOD_General.gGeneralConfig.TipoPagoClientes Then
                    DoctoRelacionado.PropinaAnt /= CDbl(DoctoRelacionado.TipoCambioDR)
                    DoctoRelacionado.PropinaPagada /= CDbl(DoctoRelacionado.TipoCambioDR)
                    TotalImporte /= CDbl(DoctoRelacionado.TipoCambioDR)
                End If
            End If
        End If

        ' A single payment leaves 0, and so does paying the remainder, as in the 350 example above.
        DoctoRelacionado.ImpSaldoInsoluto = CDbl(DoctoRelacionado.ImpSaldoAnt) - CDbl(DoctoRelacionado.ImpPagado)

        If MOD_General.gGeneralConfig.TipoPagoClientes Then
            ' Both tip values are rounded to two decimals before subtracting, so float residue
            ' does not appear in the result.
            DoctoRelacionado.PropinaInsoluto = CDbl(CDbl(DoctoRelacionado.PropinaAnt).ToString("N2").Replace(",", "")) - CDbl(CDbl(DoctoRelacionado.PropinaPagada).ToString("N2").Replace(",", ""))
            ' GranTotal uses the full operation total, not the "07" remainder, plus the previous
            ' tip.
            DoctoRelacionado.GranTotal = CDbl(TotalImporte) + CDbl(CDbl(DoctoRelacionado.PropinaAnt).ToString("N2").Replace(",", ""))
            Pago.TotalPropina = Operation.ExtraNumerico1.ToString("N2").Replace(",", "")
            Pago.GranTotalPago = CDbl(DoctoRelacionado.GranTotal).ToString("N2").Replace(",", "")
        End If

        ' The list is created here when CLS_Pago leaves it unset, so adding the document cannot
        ' hit a null list.
        If Pago.Documentos Is Nothing Then Pago.Documentos = New List(Of CLS_DoctoRelacionado)
        Pago.Documentos.Add(DoctoRelacionado)

        Return Pago
    End Function

End Class
End Namespace
