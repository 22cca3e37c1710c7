Imports System.IO
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

''' <summary>
''' The content check of received invoices (CLS_ImportCFDBAL.ValidateSATRequirements, what xFEC610014's Validar runs) asks
''' whether the issuer is on the SAT's article 69/69-B lists, which option LISTANEGRA (Facturak's mx.com.minetra.www.Service)
''' has the stamping stand-in (stubs/Pac, 127.0.0.1:8080) load from the SAT's workbooks in its data folder.
''' </summary>
Public Class ListaNegraTests
    Private Const Listed As String = "LIS010101AB1", Clean As String = "LIM010101CD2"

    Private Shared Function Cfdi(emisor As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""4.0"" Serie=""A"" Folio=""7""" &
            " Fecha=""2026-03-05T10:00:00"" FormaPago=""03"" SubTotal=""100.00"" Moneda=""MXN"" Total=""116.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" LugarExpedicion=""64000"">" &
            "<cfdi:Emisor Rfc=""" & emisor & """ Nombre=""PROVEEDORA"" RegimenFiscal=""601""/>" &
            "<cfdi:Receptor Rfc=""EKU9003173C9"" Nombre=""ESCUELA KEMPER URGATE"" DomicilioFiscalReceptor=""42501"" RegimenFiscalReceptor=""601"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""2"" ClaveUnidad=""H87"" Descripcion=""Tornillo"" ValorUnitario=""50"" Importe=""100"" ObjetoImp=""02""/></cfdi:Conceptos>" &
            "<cfdi:Impuestos TotalImpuestosTrasladados=""16.00""><cfdi:Traslados><cfdi:Traslado Base=""100"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""16.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""" & Guid.NewGuid().ToString().ToUpper() & """ FechaTimbrado=""2026-03-05T10:01:00"" RfcProvCertif=""SPR190613I52""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>"
    End Function

    <Fact>
    Public Sub ValidateSATRequirements_IssuerOnDefinitive69B_IsFlaggedWithItsList()
        ' Facturak's books first: the lib's settings (its service addresses) are read as the program reads them, before
        ' a web service client (under Mono, the web configuration answers after one).
        NewFacturakDatabase()
        ' The SAT's five workbooks (RFC, name) in the stand-in's data folder, which runtests.sh and .ci/run start beside
        ' the SMTP receiver's; the definitive 69-B list holds one supplier.
        Dim pacDir = Path.Combine(Path.GetDirectoryName(Environment.GetEnvironmentVariable("SMTP_MAILDIR")), "pac")
        For Each name In {"globalIncumplidos", "globalNoLocalizados", "globalPresuntos", "globalDefinitivos", "globalDesvirtuaron"}
            Using book As New XLWorkbook()
                Dim sheet = book.Worksheets.Add("Listado")
                sheet.Cell(1, 1).Value = "RFC" : sheet.Cell(1, 2).Value = "Nombre del Contribuyente"
                If name = "globalDefinitivos" Then sheet.Cell(2, 1).Value = Listed : sheet.Cell(2, 2).Value = "LISTADA SA DE CV"
                book.SaveAs(Path.Combine(pacDir, name & ".xlsx"))
            End Using
        Next
        Call New mx.com.minetra.www.Service().LoadBlacklist()

        Dim import As New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, Path.GetTempPath(), eImportStatusCFD.Pendientes) With {.TempPath = Path.GetTempPath()}
        For Each rfc In {Listed, Clean}
            Dim row = import.ImportCFDXMLTable.NewRow()
            row("CFDFileName") = rfc & ".xml" : row("FileName") = rfc & ".xml" : row("CFDXMLString") = Cfdi(rfc)
            import.ImportCFDXMLTable.Rows.Add(row)
        Next
        import.ValidateSATRequirements()

        Dim listedRow = import.ImportCFDXMLTable.Rows(0), cleanRow = import.ImportCFDXMLTable.Rows(1)
        Assert.Equal(1, listedRow("BlackListSAT"))
        Assert.Equal("4", listedRow("TypeBackList"))
        Assert.Contains("Contenido: El RFC: " & Listed & " se encuentra en la(s) lista(s) del SAT: ; Lista 69B: 4", CStr(listedRow("ResultMessage")))
        Assert.Equal(0, cleanRow("BlackListSAT"))
        Assert.DoesNotContain("lista(s) del SAT", CStr(cleanRow("ResultMessage")))
    End Sub

    ' The lookup reads the blacklist of the database its ConnectionString names: an RFC listed in that database is found
    ' while the system's connection points at another database.
    <Fact>
    Public Sub RFCExists_ReadsTheDatabaseItsConnectionStringNames()
        Dim cs = Server & NewFacturakDatabase()
        NewFacturakDatabase()
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BusinessLayer.CLS_ListanegraBAL.BookName, New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
            New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", Listed),
            New CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre", "LISTADA SA DE CV"),
            New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tipo", "4")}, Nothing, cs)
        Dim lista As New BusinessLayer.CLS_ListanegraBAL With {.ConnectionString = cs}
        Assert.Equal(4, lista.RFCExists(Listed))
        Assert.Equal(0, lista.RFCExists(Clean))
    End Sub

    ''' <summary>A version 3.2 invoice dated after 31/03/2023 fails the content check, as every version below 4.0 does.</summary>
    <Fact>
    Public Sub ValidateSATRequirements_Version32DatedAfterMarch2023_FailsTheContentCheck()
        NewFacturakDatabase()
        Dim import As New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, Path.GetTempPath(), eImportStatusCFD.Pendientes) With {.TempPath = Path.GetTempPath()}
        Dim row = import.ImportCFDXMLTable.NewRow()
        row("CFDFileName") = "v32.xml" : row("FileName") = "v32.xml"
        row("CFDXMLString") = "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" version=""3.2"" serie=""A"" folio=""8""" &
            " fecha=""2024-03-05T10:00:00"" formaDePago=""PAGO EN UNA SOLA EXHIBICION"" subTotal=""100.00"" total=""116.00"" tipoDeComprobante=""ingreso"" metodoDePago=""01"" LugarExpedicion=""MONTERREY"">" &
            "<cfdi:Emisor rfc=""" & Clean & """ nombre=""PROVEEDORA""><cfdi:RegimenFiscal Regimen=""601""/></cfdi:Emisor>" &
            "<cfdi:Receptor rfc=""EKU9003173C9"" nombre=""ESCUELA KEMPER URGATE""/>" &
            "<cfdi:Conceptos><cfdi:Concepto cantidad=""2"" unidad=""PIEZA"" descripcion=""Tornillo"" valorUnitario=""50"" importe=""100""/></cfdi:Conceptos>" &
            "<cfdi:Impuestos totalImpuestosTrasladados=""16.00""><cfdi:Traslados><cfdi:Traslado impuesto=""IVA"" tasa=""16.00"" importe=""16.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital version=""1.0"" UUID=""" & Guid.NewGuid().ToString().ToUpper() & """ FechaTimbrado=""2024-03-05T10:01:00""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>"
        import.ImportCFDXMLTable.Rows.Add(row)

        import.ValidateSATRequirements()

        Assert.Contains("no puede utilizar versiones menores al 4.0", CStr(row("ResultMessage")))
        Assert.Equal(False, row("BasicContent"))
    End Sub
End Class
