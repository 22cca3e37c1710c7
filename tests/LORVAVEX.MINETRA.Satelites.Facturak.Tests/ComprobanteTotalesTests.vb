Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>
''' The totals and taxes of a pre-invoice's CFDI 4.0: the pre-invoice saved in its series' book and read back, converted as
''' CreateCfdWithLorvavexLibrary2 converts it under a CFDI 4.0 configuration (Convert2Comprobante40, before sealing).
''' </summary>
Public Class ComprobanteTotalesTests
    Private Shared Function Linea(importe As Decimal, iva As Decimal, Optional descuento As Decimal = 0D) As CLS_OperacionDetalleInfo
        Return New CLS_OperacionDetalleInfo With {.Codigo = "P", .Descripcion = "Concepto", .Cantidad = 1D, .Unidades = "Pieza", .ValorUnitario = importe,
            .Importe = importe, .DescuentoImporte = descuento, .IvaPorciento = iva, .IvaImporte = Math.Round((importe - descuento) * iva / 100D, 2),
            .ClaveProdServ = "01010101", .ClaveUnidad = "H87", .ObjetoImp = "02"}
    End Function

    ''' <summary>
    ''' Lines left out of the CFD count for nothing, lines not subject to tax carry none, transfers are summed by rate and
    ''' withholdings by tax, and the total is subtotal - discount + transferred - withheld; the general public takes the
    ''' place of issue as its address and regime 616.
    ''' </summary>
    <Fact>
    Public Sub SumsLinesGroupsTaxesByRateAndTotals()
        Dim cs As String = Server & FacturakDatabase()
        MOD_General.gGeneralConfig.RegimenFiscal = "601 General de Ley"
        Dim serie As CLS_SerieInfo = OperacionTests.NewSerie(cs, "T")
        Dim op As New CLS_OperacionInfo With {.FormaPago = "03 Transferencia", .MetodoPago = "PUE", .Moneda = "MXN", .UsoCFDI = "S01 Sin efectos",
            .ExpedidoEn = New CLS_SurcursalInfo With {.CodigoPostal = "64000"}, .TipoComprobante = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Ingreso}}
        op.Receptor.Rfc = "XAXX010101000"
        op.Receptor.RazonSocial = "PUBLICO EN GENERAL"
        op.Detalle.Add(Linea(1000D, 16D, 100D))
        op.Detalle.Add(Linea(500D, 16D))
        op.Detalle.Add(Linea(200D, 8D))
        Dim retenida = Linea(300D, 16D)
        retenida.ISRRetPorcentaje = 10D : retenida.ISRRetImporte = 30D
        retenida.IVARetPorcentaje = 10.6667D : retenida.IVARetImporte = 32D
        op.Detalle.Add(retenida)
        Dim sinImpuesto = Linea(50D, 0D)
        sinImpuesto.ObjetoImp = "01 No objeto"
        op.Detalle.Add(sinImpuesto)
        Dim excluida = Linea(999D, 16D)
        excluida.ExcluirDelCFD = True
        op.Detalle.Add(excluida)

        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim back As CLS_OperacionInfo = bal.GetOperacion(serie, bal.Save(serie, op))

        Dim c = bal.Convert2Comprobante40(back, New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo With {.Rfc = "AAA010101AAA", .RazonSocial = "EMISOR"})

        Assert.Equal(5, c.Conceptos.Concepto.Count)
        Assert.Equal(2050D, c.SubTotal)
        Assert.Equal(100D, c.Descuento)
        Assert.Null(c.Conceptos.Concepto(4).Impuestos)
        Dim t16 = c.Impuestos.Traslados.Traslado.Single(Function(t) t.TasaOCuota = 0.16D)
        Assert.Equal(1700D, t16.Base)
        Assert.Equal(272D, t16.Importe)
        Assert.Equal(16D, c.Impuestos.Traslados.Traslado.Single(Function(t) t.TasaOCuota = 0.08D).Importe)
        Assert.Equal(288D, c.Impuestos.TotalImpuestosTraslados)
        Assert.Equal(30D, c.Impuestos.Retenciones.Retencion.Single(Function(r) r.Impuesto = "001").Importe)
        Assert.Equal(62D, c.Impuestos.TotalImpuestosRetenidos)
        Assert.Equal(2050D - 100D + 288D - 62D, c.Total)
        Assert.Equal("03", c.FormaPago)
        Assert.Equal("64000", c.Receptor.DomicilioFiscalReceptor)
        Assert.Equal("616", c.Receptor.RegimenFiscalReceptor)
        Assert.Equal("601", c.Emisor.RegimenFiscal)
    End Sub
End Class
