' Stand-in's CFDI 4.0 original string, built from the XML as the SAT's transformation builds it: the attribute values
' of each node in document order ("||a|b|...||"), each node's attributes in the order the SAT lists them, the
' comprobante's taxes with their totals after each group; no seal, certificate, addenda or stamp.
Public Module OriginalString
    ' Attribute order of the nodes whose attributes the SAT lists in another order than a writer may use.
    Private ReadOnly AttributeOrder As New Dictionary(Of String, String()) From {
        {"Comprobante", {"Version", "Serie", "Folio", "Fecha", "FormaPago", "NoCertificado", "CondicionesDePago", "SubTotal", "Descuento", "Moneda", "TipoCambio", "Total", "TipoDeComprobante", "Exportacion", "MetodoPago", "LugarExpedicion", "Confirmacion"}},
        {"InformacionGlobal", {"Periodicidad", "Meses", "Año"}},
        {"Emisor", {"Rfc", "Nombre", "RegimenFiscal", "FacAtrAdquirente"}},
        {"Receptor", {"Rfc", "Nombre", "DomicilioFiscalReceptor", "ResidenciaFiscal", "NumRegIdTrib", "RegimenFiscalReceptor", "UsoCFDI"}},
        {"Concepto", {"ClaveProdServ", "NoIdentificacion", "Cantidad", "ClaveUnidad", "Unidad", "Descripcion", "ValorUnitario", "Importe", "Descuento", "ObjetoImp"}},
        {"Traslado", {"Base", "Impuesto", "TipoFactor", "TasaOCuota", "Importe"}},
        {"Retencion", {"Base", "Impuesto", "TipoFactor", "TasaOCuota", "Importe"}},
        {"ACuentaTerceros", {"RfcACuentaTerceros", "NombreACuentaTerceros", "RegimenFiscalACuentaTerceros", "DomicilioFiscalACuentaTerceros"}},
        {"Totales", {"TotalRetencionesIVA", "TotalRetencionesISR", "TotalRetencionesIEPS", "TotalTrasladosBaseIVA16", "TotalTrasladosImpuestoIVA16", "TotalTrasladosBaseIVA8", "TotalTrasladosImpuestoIVA8", "TotalTrasladosBaseIVA0", "TotalTrasladosImpuestoIVA0", "TotalTrasladosBaseIVAExento", "MontoTotalPagos"}},
        {"Pago", {"FechaPago", "FormaDePagoP", "MonedaP", "TipoCambioP", "Monto", "NumOperacion", "RfcEmisorCtaOrd", "NomBancoOrdExt", "CtaOrdenante", "RfcEmisorCtaBen", "CtaBeneficiario", "TipoCadPago", "CertPago", "CadPago", "SelloPago"}},
        {"DoctoRelacionado", {"IdDocumento", "Serie", "Folio", "MonedaDR", "EquivalenciaDR", "NumParcialidad", "ImpSaldoAnt", "ImpPagado", "ImpSaldoInsoluto", "ObjetoImpDR"}},
        {"RetencionDR", {"BaseDR", "ImpuestoDR", "TipoFactorDR", "TasaOCuotaDR", "ImporteDR"}},
        {"TrasladoDR", {"BaseDR", "ImpuestoDR", "TipoFactorDR", "TasaOCuotaDR", "ImporteDR"}},
        {"RetencionP", {"ImpuestoP", "ImporteP"}},
        {"TrasladoP", {"BaseP", "ImpuestoP", "TipoFactorP", "TasaOCuotaP", "ImporteP"}}}

    ''' <summary>The original string; order is the attribute order of another document's nodes (a retention's), else the CFDI's.</summary>
    Public Function Build(comprobante As XElement, Optional order As Dictionary(Of String, String()) = Nothing) As String
        Dim fields As New List(Of String)
        Add(comprobante, fields, If(order, AttributeOrder))
        Return "||" & String.Join("|", fields) & "||"
    End Function

    Private Sub Add(node As XElement, fields As List(Of String), orders As Dictionary(Of String, String()))
        Select Case node.Name.LocalName
            Case "Addenda", "TimbreFiscalDigital" : Return
        End Select
        Dim isComprobante = node.Parent Is Nothing
        Dim attrs = node.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration AndAlso a.Name.Namespace = XNamespace.None AndAlso
                                                 Not (isComprobante AndAlso (a.Name.LocalName = "Sello" OrElse a.Name.LocalName = "Certificado"))).ToList()
        Dim order As String() = Nothing
        If orders.TryGetValue(node.Name.LocalName, order) Then attrs = attrs.OrderBy(Function(a) If(Array.IndexOf(order, a.Name.LocalName) < 0, order.Length, Array.IndexOf(order, a.Name.LocalName))).ToList()
        ' The comprobante's taxes: the withholdings, their total, the transfers, their total.
        If node.Name.LocalName = "Impuestos" AndAlso node.Parent IsNot Nothing AndAlso node.Parent.Parent Is Nothing Then
            For Each group In {"Retenciones", "Traslados"}
                For Each child In node.Elements().Where(Function(e) e.Name.LocalName = group)
                    Add(child, fields, orders)
                Next
                Dim total = node.Attribute(If(group = "Retenciones", "TotalImpuestosRetenidos", "TotalImpuestosTrasladados"))
                If total IsNot Nothing Then fields.Add(Normal(total.Value))
            Next
            Return
        End If
        For Each a In attrs
            fields.Add(Normal(a.Value))
        Next
        For Each child In node.Elements()
            Add(child, fields, orders)
        Next
    End Sub

    Private Function Normal(value As String) As String
        Return Text.RegularExpressions.Regex.Replace(value.Trim(), "\s+", " ")
    End Function
End Module
