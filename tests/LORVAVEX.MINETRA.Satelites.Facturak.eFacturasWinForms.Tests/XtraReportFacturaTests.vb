' Turns a stamped CFDI into a PDF through the default invoice report and checks that the PDF shows
' the invoice's main data. The business layer builds the report's data set from the invoice info
' against a fresh database. The data set is written as XML to a private temporary folder, and the
' report reads that file through XmlDataPath and exports the PDF beside it. PdfPig then reads the
' PDF back, and the words are joined into printed rows so that each expected text can be matched
' against one row.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' The default invoice report XtraReportFactura, which renders an invoice with no print format of its own (the mail's PDF,
' the preview): over the XML of its data set (CLS_ComprobanteBAL.GetComprobanteDataSource, written as
' CLS_FacturaPreview.ShowPreviewComprobanteEx writes it), against the SQL Server stand-in (127.0.0.1,1433).
Public Class XtraReportFacturaTests
    ''' <summary>
    ''' The same value goes into the stamp's UUID attribute, the invoice info and the expected "UUID
    ''' " row, so all three agree.
    ''' </summary>
    Private Const Uuid As String = "6F1D2C3B-4A59-4E6F-8A7B-9C0D1E2F3A4B"
    ''' <summary>
    ''' The amounts are consistent so the totals can be checked. The lines are 1×120.00 and 2×40.00,
    ''' for a subtotal of 200.00. Tax is 16% of each line, 19.20 + 12.80 = 32.00, and the total is
    ''' 232.00.
    ''' </summary>
    Private Const Cfdi As String = "<?xml version=""1.0"" encoding=""utf-8""?>
<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" Version=""4.0"" Serie=""A"" Folio=""7"" Fecha=""2026-12-15T10:00:00"" SubTotal=""200.00"" Moneda=""MXN"" Total=""232.00"" TipoDeComprobante=""I"" Exportacion=""01"" LugarExpedicion=""42501"" NoCertificado=""30001000000500003416"" Sello=""c2VsbG8="" Certificado=""Y2VydA=="">
  <cfdi:Emisor Rfc=""EKU9003173C9"" Nombre=""ESCUELA KEMPER URGATE"" RegimenFiscal=""601""/>
  <cfdi:Receptor Rfc=""XAXX010101000"" Nombre=""PUBLICO EN GENERAL"" DomicilioFiscalReceptor=""42501"" RegimenFiscalReceptor=""616"" UsoCFDI=""S01""/>
  <cfdi:Conceptos>
    <cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""1"" ClaveUnidad=""H87"" Descripcion=""Escritorio"" ValorUnitario=""120.00"" Importe=""120.00"" ObjetoImp=""02"">
      <cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=""120.00"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""19.20""/></cfdi:Traslados></cfdi:Impuestos>
    </cfdi:Concepto>
    <cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""2"" ClaveUnidad=""H87"" Descripcion=""Silla"" ValorUnitario=""40.00"" Importe=""80.00"" ObjetoImp=""02"">
      <cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=""80.00"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""12.80""/></cfdi:Traslados></cfdi:Impuestos>
    </cfdi:Concepto>
  </cfdi:Conceptos>
  <cfdi:Impuestos TotalImpuestosTrasladados=""32.00""><cfdi:Traslados><cfdi:Traslado Base=""200.00"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""32.00""/></cfdi:Traslados></cfdi:Impuestos>
  <cfdi:Complemento><tfd:TimbreFiscalDigital xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""1.1"" UUID=""" & Uuid & """ FechaTimbrado=""2026-12-15T10:00:05"" RfcProvCertif=""SPR190613I52"" SelloCFD=""c2VsbG8="" NoCertificadoSAT=""30001000000500003456"" SelloSAT=""c2F0""/></cfdi:Complemento>
</cfdi:Comprobante>"

    ' A stamped CFDI's PDF holds its issuer, customer, serie-folio, UUID, one line per concept and the subtotal, taxes and total.
    <Fact>
    Public Sub StampedInvoice_PdfShowsTheInvoice()
        Dim cs = Server & NewFacturakDatabase()
        Dim invoice As New CLS_ComprobanteInfo With {.Version = "4.0", .FolioSeries = "A", .FolioNumber = "7", .UUID = Uuid, .Total = 232D, .CFDXML = Cfdi}
        Dim ds = New CLS_ComprobanteBAL With {.ConnectionString = cs}.GetComprobanteDataSource(invoice)
        ' A GUID in "N" format (32 hex digits, no hyphens) keeps runs from sharing files.
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The XML must exist before the report is built, because XmlDataPath only names the file
        ' the report loads.
        ds.WriteXml(Path.Combine(dir, "facturaPDF.xml"))

        Call New XtraReportFactura With {.XmlDataPath = Path.Combine(dir, "facturaPDF.xml")}.ExportToPdf(Path.Combine(dir, "factura.pdf"))

        Dim lines As New List(Of String)
        Using pdf = UglyToad.PdfPig.PdfDocument.Open(Path.Combine(dir, "factura.pdf"))
            For Each page In pdf.GetPages()
                ' Words are grouped by their rounded bottom edge, so the words of one printed row
                ' become one string, joined in PdfPig's word order. For example, the quantity,
                ' description, unit price and amount of the first concept become "1 Escritorio
                ' 120.00 120.00".
                lines.AddRange(page.GetWords().GroupBy(Function(w) Math.Round(w.BoundingBox.Bottom)).Select(Function(g) String.Join(" ", g.Select(Function(w) w.Text))))
            Next
        End Using
        For Each expected In {"ESCUELA KEMPER URGATE", "PUBLICO EN GENERAL", "Serie A", "Folio 7", "UUID " & Uuid,
                              "1 Escritorio 120.00 120.00", "2 Silla 40.00 80.00", "Subtotal 200.00", "Impuestos 32.00", "Total 232.00"}
            ' Contains lets a row carry extra text. The failure message lists every row, separated
            ' by " / ".
            Assert.True(lines.Any(Function(l) l.Contains(expected)), expected & " not in: " & String.Join(" / ", lines))
        Next
    End Sub
End Class
