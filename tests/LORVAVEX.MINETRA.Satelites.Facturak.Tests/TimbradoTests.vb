Imports System.IO
Imports System.Xml.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports Org.BouncyCastle.Asn1.Pkcs
Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509

''' <summary>
''' Issuing an invoice: a pre-invoice of serie A sealed and stamped through CLS_OperacionBAL.CreateCfdWithLorvavexLibrary2
''' (what xFEC500110's CFD action calls), against the SQL Server stand-in (127.0.0.1,1433) and the stamping stand-in
''' (stubs/Pac, 127.0.0.1:8080, the provider code 0 a new configuration has), behind the folio purchase check.
''' </summary>
Public Class TimbradoTests
    Private Const Rfc As String = "EKU9003173C9"

    ' The company's CSD made like the SAT's (.cer with its 20-digit number in its serial, PKCS#8 .key), as the certificates
    ' screen gets them; a new number each time (the program keeps a certificate's signing key by its number).
    Private Shared Function NewCsd(dir As String, tag As String, Optional Serial As String = Nothing) As String()
        If Serial Is Nothing Then Serial = "300010000005" & New Random().Next(10000000, 99999999).ToString()
        Dim gen As New RsaKeyPairGenerator()
        gen.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim pair As AsymmetricCipherKeyPair = gen.GenerateKeyPair()
        Dim name As New X509Name("CN=ESCUELA KEMPER URGATE,O=ESCUELA KEMPER URGATE,C=MX")
        Dim cg As New X509V3CertificateGenerator()
        cg.SetSerialNumber(New Org.BouncyCastle.Math.BigInteger(1, Text.Encoding.ASCII.GetBytes(Serial)))
        cg.SetIssuerDN(name) : cg.SetSubjectDN(name)
        cg.SetNotBefore(Date.Today.AddYears(-1)) : cg.SetNotAfter(Date.Today.AddYears(3))
        cg.SetPublicKey(pair.Public)
        Dim cer = Path.Combine(dir, tag & ".cer"), key = Path.Combine(dir, tag & ".key")
        File.WriteAllBytes(cer, cg.Generate(New Asn1SignatureFactory("SHA256WITHRSA", pair.Private)).GetEncoded())
        Dim salt(7) As Byte
        Call New SecureRandom().NextBytes(salt)
        File.WriteAllBytes(key, EncryptedPrivateKeyInfoFactory.CreateEncryptedPrivateKeyInfo(PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc.Id,
            "12345678a".ToCharArray(), salt, 2048, PrivateKeyInfoFactory.CreatePrivateKeyInfo(pair.Private)).GetEncoded())
        Return {cer, key}
    End Function

    ''' <summary>Facturak's books from its setup, the company, its certificate (through the certificates screen's processing), serie A and a saved pre-invoice of two lines.</summary>
    Private Shared Dir_ As String

    Friend Shared Function NewPreInvoice(ByRef cs As String, ByRef serie As CLS_SerieInfo) As CLS_OperacionInfo
        ' Facturak's books as its setup (option DC) makes them, in a database of this test's own (folios bought and consumed).
        cs = Server & NewFacturakDatabase()
        ' The client's configuration (the project administrator's first-time wizard keeps it in the Estuder database).
        [GLOBAL].CONFIG.LicenseCode = "1"
        [GLOBAL].CONFIG.ProjectCode = "1"
        Call New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().Save(New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo With {.ClientName = "ESCUELA KEMPER URGATE"})
        ' The master book of Zalrevik's structure (CLS_Zalrevik), where an issued payment is registered.
        Call New CLS_Book(cs).VerifyBookStruct(New Business.CLS_gMaestraBAL().GetBookStructure("Facturak"))
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("rfc", Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String),
            New CLS_FieldValues("razonSocial", "ESCUELA KEMPER URGATE", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String),
            New CLS_FieldValues("codigoPostal", "42501", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String)}, Nothing, cs)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.RegimenFiscal = "601"
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dir_ = dir
        Directory.CreateDirectory(dir)
        Dim csd = NewCsd(dir, "csd")
        Dim certBal As New CLS_CertificadoBAL With {.ConnectionString = cs, .TempPath = dir}
        Dim cert = certBal.ProcessCertificatePrivateFile(New CLS_CertificadoInfo With {.CetificateFile = csd(0), .KeyFile = csd(1), .Password = "12345678a"})
        cert.Active = True
        certBal.Save(cert)

        serie = New CLS_SerieInfo With {.Serie = "A", .Rfc = Rfc, .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(serie, CreateNewBook:=True)
        Dim op As New CLS_OperacionInfo With {.FolioSerie = "A", .FormaPago = "99", .MetodoPago = "PPD", .Moneda = "MXN", .UsoCFDI = "S01",
            .Subtotal = 1300D, .TotalIva = 208D, .TotalImporte = 1508D, .Version = "4.0", .FechaFactura = Date.Today}
        op.ExpedidoEn.CodigoPostal = "42501"
        op.Receptor.Rfc = "XAXX010101000"
        op.Receptor.RazonSocial = "PUBLICO EN GENERAL"
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P1", .Descripcion = "Servicio", .Cantidad = 2D, .Unidades = "Servicio",
            .ValorUnitario = 500D, .Importe = 1000D, .IvaPorciento = 16D, .IvaImporte = 160D, .ClaveProdServ = "81111500", .ClaveUnidad = "E48", .ObjetoImp = "02"})
        op.Detalle.Add(New CLS_OperacionDetalleInfo With {.Codigo = "P2", .Descripcion = "Pieza", .Cantidad = 3D, .Unidades = "Pieza",
            .ValorUnitario = 100D, .Importe = 300D, .IvaPorciento = 16D, .IvaImporte = 48D, .ClaveProdServ = "31161500", .ClaveUnidad = "H87", .ObjetoImp = "02"})
        op.Id = New CLS_OperacionBAL With {.ConnectionString = cs}.Save(serie, op)
        Return op
    End Function

    ' Refused while no folios are purchased; after the test's own purchase stamped: the issued voucher holds the UUID,
    ' the stamped XML's TFD carries the voucher's seal, and the folio is counted as consumed.
    <Fact>
    Public Sub PreInvoice_IsStampedOnlyWithPurchasedFolios()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        Dim op = NewPreInvoice(cs, serie)
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim refused = Assert.ThrowsAny(Of Exception)(Function() bal.CreateCfdWithLorvavexLibrary2(bal.GetOperacion(serie, op.Id)))
        Assert.Contains("No hay folios disponibles. Favor de verificar", refused.Message)

        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim issued = bal.CreateCfdWithLorvavexLibrary2(bal.GetOperacion(serie, op.Id))
        Dim saved = New CLS_ComprobanteBAL With {.ConnectionString = cs}.GetComprobante("A", op.Id, 12)
        Assert.NotNull(saved)
        Assert.Matches("^[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}$", saved.UUID)
        Dim tfd = XDocument.Parse(saved.CFDXML).Descendants(XNamespace.Get("http://www.sat.gob.mx/TimbreFiscalDigital") + "TimbreFiscalDigital").Single()
        Assert.Equal(saved.UUID, CStr(tfd.Attribute("UUID")))
        Assert.Equal(saved.DigitalSeal, CStr(tfd.Attribute("SelloCFD")))
        Assert.Equal(1D, CDec(New CLS_FoliosControlBAL().GetEntityObject().FolioConsumidos))
    End Sub
    ' The active certificate replaced (through the certificates' Save) by another one of the same number and another key:
    ' the voucher sealed with the company's key no longer matches the certificate it carries.
    Private Shared Sub TamperCertificate(cs As String)
        Dim certBal As New CLS_CertificadoBAL With {.ConnectionString = cs, .TempPath = Dir_}
        Dim cert = certBal.GetCertificadoActivo(Date.Today)
        Dim other = NewCsd(Dir_, "otro", cert.SerialNumber)
        cert.Data = certBal.ProcessCertificatePrivateFile(New CLS_CertificadoInfo With {.CetificateFile = other(0), .KeyFile = other(1), .Password = "12345678a"}).Data
        certBal.Save(cert)
    End Sub

    ' A pre-invoice sealed with a certificate that is not the seal's is refused by the provider, whose message reaches the
    ' caller; no voucher is issued.
    <Fact>
    Public Sub PreInvoice_WithTamperedCertificate_IsRefusedByTheProvider()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        Dim op = NewPreInvoice(cs, serie)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        TamperCertificate(cs)
        Dim bal As New CLS_OperacionBAL With {.ConnectionString = cs}
        Dim refused = Assert.ThrowsAny(Of Exception)(Function() bal.CreateCfdWithLorvavexLibrary2(bal.GetOperacion(serie, op.Id)))
        Assert.Contains("El sello del comprobante no es válido", refused.Message)
        Assert.Null(New CLS_ComprobanteBAL With {.ConnectionString = cs}.GetComprobante("A", op.Id, 12))
    End Sub

    ' Serie P of payments, in a book of its own (the series screen's answer to its template question).
    Private Shared Sub NewPaymentSerie(cs As String)
        Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(New CLS_SerieInfo With {.Serie = "P", .Rfc = Rfc, .OperationType = TypeCFD.Pago, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}, CreateNewBook:=True)
    End Sub

    ' A payment to the general public, with its one concept.
    Private Shared Function NewPayment() As CLS_OperacionInfo
        Dim p As New CLS_OperacionInfo With {.FolioSerie = "P", .Moneda = "XXX", .UsoCFDI = "CP01", .ExportacionSAT = "01", .FechaFactura = Date.Today}
        p.ExpedidoEn.CodigoPostal = "42501"
        p.Receptor.Rfc = "XAXX010101000"
        p.Receptor.RazonSocial = "PUBLICO EN GENERAL"
        p.Detalle.Add(New CLS_OperacionDetalleInfo With {.ClaveProdServ = "84111506", .Cantidad = 1D, .ClaveUnidad = "ACT", .Descripcion = "Pago", .ObjetoImp = "01"})
        Return p
    End Function

    ' One transfer of 1508.00 that pays the invoice (serie A) given in full.
    Private Shared Function NewPago(uuid As String, folio As String) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
        Return New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago) From {New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago With {
            .FechaPago = Date.Now.ToString("yyyy-MM-ddTHH:mm:ss"), .FormaDePagoP = "03", .MonedaP = "MXN", .TipoCambioP = "1", .Monto = "1508.00",
            .Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado) From {New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado With {
                .IdDocumento = uuid, .Serie = "A", .Folio = folio, .MonedaDR = "MXN", .NumParcialidad = "1", .ImpSaldoAnt = "1508.00", .ImpPagado = "1508.00",
                .ImpSaldoInsoluto = "0.00", .ObjetoImpDR = "01"}}}}
    End Function

    ' The payment complement of the stamped invoice (serie P): refused while the folios are used up, stamped after another
    ' purchase (its voucher holds the UUID, its TFD the voucher's seal).
    <Fact>
    Public Sub PaymentComplement_IsRefusedWithoutFoliosAndStampedAfterAPurchase()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        Dim op = NewPreInvoice(cs, serie)
        NewPaymentSerie(cs)
        Call New CLS_FoliosControlBAL().AddFolios(1)
        Dim invoice = New CLS_OperacionBAL With {.ConnectionString = cs}.CreateCfdWithLorvavexLibrary2(New CLS_OperacionBAL With {.ConnectionString = cs}.GetOperacion(serie, op.Id))
        Dim pagos As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = cs}
        Dim refused = Assert.ThrowsAny(Of Exception)(Function() pagos.CreateCfdWithLorvavexLibrary2(NewPayment(), NewPago(invoice.UUID, invoice.FolioNumber)))
        Assert.Contains("No hay folios disponibles. Favor de verificar", refused.Message)

        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim issued = pagos.CreateCfdWithLorvavexLibrary2(NewPayment(), NewPago(invoice.UUID, invoice.FolioNumber))
        Assert.Matches("^[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}$", issued.UUID)
        Dim tfd = XDocument.Parse(issued.CFDXML).Descendants(XNamespace.Get("http://www.sat.gob.mx/TimbreFiscalDigital") + "TimbreFiscalDigital").Single()
        Assert.Equal(issued.UUID, CStr(tfd.Attribute("UUID")))
        Assert.Equal(issued.DigitalSeal, CStr(tfd.Attribute("SelloCFD")))
    End Sub

    ' A payment complement issued through CLS_ComplementosPagosBAL under the CFDI 4.0 configuration (provider Minetra, which
    ' it stamps through Edicom's service): stamped, with its payment's related document.
    <Fact>
    Public Sub PaymentComplement40_OfComplementosPagos_IsStampedWithItsPayment()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        NewPreInvoice(cs, serie)
        NewPaymentSerie(cs)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Minetra
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim payment = NewPayment()
        payment.Receptor.DomicilioFical.CodigoPostal = "42501"
        payment.Receptor.RegimenFiscalReceptor = "616"
        Dim pago = NewPago("5FB2822E-396D-4725-8521-CDC4BDD20CCF", "1")

        Dim issued = New Business.CLS_ComplementosPagosBAL With {.ConnectionString = cs}.CreateCfdWithLorvavexLibrary2(payment, pago)

        Dim cfdi = XDocument.Parse(issued.CFDXML)
        Assert.Equal(issued.UUID, CStr(cfdi.Descendants(XNamespace.Get("http://www.sat.gob.mx/TimbreFiscalDigital") + "TimbreFiscalDigital").Single().Attribute("UUID")))
        Assert.Equal({"5FB2822E-396D-4725-8521-CDC4BDD20CCF"}, cfdi.Descendants().Where(Function(e) e.Name.LocalName = "DoctoRelacionado").Select(Function(e) CStr(e.Attribute("IdDocumento"))))
    End Sub

    ' A retention of serie R with two withheld taxes (ISR, IVA), kept in its books as the retentions' integrator keeps it,
    ' with the provider that stamps retentions (InvoiceOne) configured and a folio purchased.
    Private Shared Function NewRetention(ByRef cs As String) As Integer
        Dim serie As CLS_SerieInfo = Nothing
        NewPreInvoice(cs, serie)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
        config.NoDecimalesCFD = 2
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(New CLS_SerieInfo With {.Serie = "R", .Rfc = Rfc, .IsRetencion = True, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}, CreateNewBook:=True)
        Dim fields = Function(values As Object()) Enumerable.Range(0, values.Length \ 2).Select(Function(i) New CLS_FieldValues(CStr(values(2 * i)), values(2 * i + 1),
            If(TypeOf values(2 * i + 1) Is Decimal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))).ToList()
        Dim id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("Retencion_Captura", fields({"serie", "R", "CveRet", "14", "NacionalidadRec", "Nacional",
            "RFCReceptor", "XAXX010101000", "RaznSocialRecep", "PUBLICO EN GENERAL", "DomicilioFiscalR", "42501", "Ejercicio", 2026D, "MesinicialSAT", "01", "MesFinalSAT", "01",
            "Montototal", 10000D, "Montogravado", 10000D, "Montoexento", 0D, "Montototalreten", 2066.67D}), Nothing, cs)
        For Each tax In {({"001", 1000D}), ({"002", 1066.67D})}
            CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_Retencion_ImpRetenidosBAL.BookName, fields({"idRet", CDec(id), "BaseImp", 10000D, "Impuesto", tax(0), "montoRet", tax(1), "TipoPagoRetSAT", "01"}), Nothing, cs)
        Next
        Call New CLS_FoliosControlBAL().AddFolios(1)
        Return id
    End Function

    ' Facturak's "Emitir Retención" (CLS_InvoicesRetencion.Commit): the texts of the message boxes it shows.
    Private Shared Function CommitRetention(id As Integer) As List(Of String)
        Dim boxes As New List(Of String)
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Visible AndAlso Not f.InvokeRequired Then boxes.Add(Convert.ToString(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Call New eFacturasWinForms.CLS_InvoicesRetencion().Commit(id)
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        Return boxes
    End Function

    ' Stamped: its row holds the retention 2.0 stamped with both taxes and the TFD's UUID, and a folio is consumed.
    <Fact>
    Public Sub Retention_WithTwoTaxes_IsStamped()
        Dim cs As String = Nothing
        Dim id = NewRetention(cs)
        Assert.Equal({"Proceso realizado correctamente"}, CommitRetention(id))
        Dim row = New CLS_BookDataset("Retencion_Captura", "Num_doc = " & id, Nothing, cs).HeaderTable.Rows(0)
        Dim ret = XDocument.Parse(CStr(row("xml"))).Root
        Dim ns = ret.Name.Namespace
        Assert.Equal({"2.0", "001|1000.00", "002|1066.67"}, {CStr(ret.Attribute("Version"))}.Concat(ret.Descendants(ns + "ImpRetenidos").Select(Function(t) CStr(t.Attribute("ImpuestoRet")) & "|" & CStr(t.Attribute("MontoRet")))))
        Dim tfd = ret.Element(ns + "Complemento").Element(XNamespace.Get("http://www.sat.gob.mx/TimbreFiscalDigital") + "TimbreFiscalDigital")
        Assert.Equal(CStr(row("uuid")), CStr(tfd.Attribute("UUID")))
        Assert.Equal(CStr(ret.Attribute("Sello")), CStr(tfd.Attribute("SelloCFD")))
        Assert.Equal(1D, CDec(New CLS_FoliosControlBAL().GetEntityObject().FolioConsumidos))
    End Sub

    ' Stamped without being kept (SaveComprobante False): the shared transaction the stamping opened is closed, not left
    ' open for later commands to join.
    <Fact>
    Public Sub Retention_StampedWithoutSaving_ClosesItsTransaction()
        Dim cs As String = Nothing
        Dim id = NewRetention(cs)
        Dim bal As New CLS_RetencionesBAL With {.ConnectionString = cs}
        Assert.NotNull(bal.CreateCfdWithLorvavexLibrary2(bal.GetRetencion20(id), False))
        Assert.Null(DataAccess.SqlHelper.CHKConnections)
    End Sub

    ' The provider answers without a stamped XML: the retention is not issued, the user sees the error and its row holds no
    ' UUID. The provider here is the test's own listener, which answers the stamping call with an empty result.
    <Fact>
    Public Sub Retention_WithNoStampedXmlFromTheProvider_IsNotIssued()
        Dim cs As String = Nothing
        Dim id = NewRetention(cs)
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim url = "http://127.0.0.1:" & CType(free.LocalEndpoint, Net.IPEndPoint).Port & "/"
        free.Stop()
        Dim provider As New Net.HttpListener()
        provider.Prefixes.Add(url)
        provider.Start()
        Dim answer = Task.Run(Sub()
                                  Dim ctx = provider.GetContext()
                                  Dim op = ctx.Request.Headers("SOAPAction").Trim(""""c).Split("/"c).Last()
                                  Dim body = Text.Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & op &
                                      "Response xmlns=""http://tempuri.org/""><" & op & "Result /></" & op & "Response></soap:Body></soap:Envelope>")
                                  ctx.Response.ContentType = "text/xml; charset=utf-8"
                                  ctx.Response.OutputStream.Write(body, 0, body.Length)
                                  ctx.Response.Close()
                              End Sub)
        ' The test's .config points the provider's address at the listener while the retention is issued.
        Dim config = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        Dim original = File.ReadAllText(config)
        File.WriteAllText(config, original.Replace("http://127.0.0.1:8080/CFDIInvoiceOne/TimbreCFDI", url))
        Global.System.Configuration.ConfigurationManager.RefreshSection("appSettings")
        Dim boxes As List(Of String)
        Try
            boxes = CommitRetention(id)
        Finally
            File.WriteAllText(config, original)
            Global.System.Configuration.ConfigurationManager.RefreshSection("appSettings")
            provider.Close()
        End Try
        Assert.True(answer.Wait(0))
        Assert.StartsWith("CreateCfdWithLORVAVEXLibrary2: InvoiceOne.Resultado: el servicio de timbrado no devolvió el comprobante timbrado", Assert.Single(boxes))
        Dim row = New CLS_BookDataset("Retencion_Captura", "Num_doc = " & id, Nothing, cs).HeaderTable.Rows(0)
        Assert.Equal("", Convert.ToString(row("uuid")))
    End Sub

    ' A dividend of the retention whose company type is given and its dividend type left empty: the retention is still read
    ' for issuing (CLS_InvoicesRetencion reads it so), the dividend with an empty type.
    <Fact>
    Public Sub Retention_WithADividendOfNoType_IsRead()
        Dim cs As String = Nothing
        Dim id = NewRetention(cs)
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_DividendosBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("NoRetencin", CDec(id), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero),
            New CLS_FieldValues("TipoSocDistrDiv", "Sociedad Nacional", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim div = New CLS_RetencionesBAL().GetRetencion20(id).Complementos.OfType(Of CFDLib.Entities.Retenciones.Complemento.DividendosEntity)().Single().DividOUtil
        Assert.Equal({"Sociedad Nacional", ""}, {div.TipoSocDistrDiv, div.CveTipDivOUtil})
    End Sub

    ' A payment complement while the configuration names a CFD version other than 3.3 and 4.0: no CFD is generated, and
    ' the caller gets the method's own message instead of a null reference.
    <Fact>
    Public Sub PaymentComplement_UnderAnotherCfdVersion_IsRefusedWithItsMessage()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        NewPreInvoice(cs, serie)
        NewPaymentSerie(cs)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim payment = NewPayment()
        payment.UsoCFDI = "P01"
        Dim pago = NewPago("5FB2822E-396D-4725-8521-CDC4BDD20CCF", "1")

        Dim refused = Assert.ThrowsAny(Of Exception)(Function() New BusinessLayer.Complementos.CLS_RecepcionPagosBAL With {.ConnectionString = cs}.CreateCfdWithLorvavexLibrary2(payment, pago))

        Assert.Contains("No se pudo generar [CFD] en este momento", refused.Message)
    End Sub

    ' A payment complement of CLS_ComplementosPagosBAL under a CFDI 3.3 configuration: the CFDI it seals (its factura.xml,
    ' kept before the stamping stand-in, which stamps only 4.0, refuses it) carries the payment given.
    <Fact>
    Public Sub PaymentComplement33_OfComplementosPagos_CarriesThePaymentsGiven()
        Dim cs As String = Nothing, serie As CLS_SerieInfo = Nothing
        NewPreInvoice(cs, serie)
        NewPaymentSerie(cs)
        Call New CLS_FoliosControlBAL().AddFolios(10)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim payment = NewPayment()
        payment.UsoCFDI = "P01"
        Dim pago = NewPago("5FB2822E-396D-4725-8521-CDC4BDD20CCF", "1")
        Dim sealed = Environment.CurrentDirectory & "\factura.xml"
        File.Delete(sealed)

        Assert.ThrowsAny(Of Exception)(Function() New Business.CLS_ComplementosPagosBAL With {.ConnectionString = cs}.CreateCfdWithLorvavexLibrary2(payment, pago))

        Dim pagos = XDocument.Load(sealed).Descendants().Where(Function(e) e.Name.LocalName = "Pago").Select(Function(e) CStr(e.Attribute("Monto")))
        Assert.Equal({"1508"}, pagos)
    End Sub

    ' A payment abroad to its effective beneficiary (the flag set) whose country of residence is stored as well: the retention
    ' is read with the payment's beneficiary, not as a payment to a non-beneficiary.
    <Fact>
    Public Sub Retention_WithAPaymentAbroadToItsEffectiveBeneficiary_CarriesTheBeneficiary()
        Dim cs As String = Nothing
        Dim id = NewRetention(cs)
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_PagosaExtranjerosBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("NoRetencin", CDec(id), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero),
            New CLS_FieldValues("EsBenefEfectDelCobro", 1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo),
            New CLS_FieldValues("PaisDeResidPara", "USA", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
            New CLS_FieldValues("ConceptoPago", "1", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
            New CLS_FieldValues("DescripcionConc", "Servicios de consultoría", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
            New CLS_FieldValues("RFC", "XEXX010101000", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
            New CLS_FieldValues("NomDenRazSocB", "CONSULTORES DEL NORTE", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto)}, Nothing, cs)
        Dim pago = New CLS_RetencionesBAL().GetRetencion20(id).Complementos.OfType(Of CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity)().Single()
        Assert.Equal("SI", pago.EsBenefEfectDelCobro)
        Assert.Null(pago.NoBeneficiario)
        Assert.Equal("CONSULTORES DEL NORTE", pago.Beneficiario.NomDenRazSocB)
    End Sub

    ' The key config file kept with a certificate is stored as it is on disk: its column holds the file's bytes, no more.
    <Fact>
    Public Sub Certificate_KeyConfigFile_IsStoredWithTheFilesLength()
        Dim cs = Server & NewFacturakDatabase()
        Dim keyconf = Path.GetTempFileName()
        File.WriteAllBytes(keyconf, New Byte() {1, 2, 3, 4, 5})
        Dim cert As New CLS_CertificadoInfo With {.SerialNumber = "30001000000500000099", .ValidFrom = Date.Today.AddYears(-1), .ValidTo = Date.Today.AddYears(3),
            .Data = "", .Active = True, .ResultKeyFile = keyconf, .KeyFileBytes = New Byte() {1}, .CetificateFileBytes = New Byte() {1}}
        Dim dao As New Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_CertificadoDAO With {.ConnectionString = cs}
        dao.AlterTableCertificateTable()
        Dim id = dao.Insert(cert)
        File.Delete(keyconf)
        Dim table = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName(Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_CertificadoDAO.BookName)
        Dim stored = CType(DataAccess.SqlHelper.ExecuteScalar("select KeyConfigFile from " & table & " where num_doc = " & id, cs), Byte())
        Assert.Equal(New Byte() {1, 2, 3, 4, 5}, stored)
    End Sub

    ' A data object on another database than the one a shared unit of work holds open runs on a connection of its own.
    <Fact>
    Public Sub DataObject_OnAnotherDatabaseThanTheSharedOne_RunsOnItsOwnConnection()
        Dim cs = Server & NewFacturakDatabase()
        NewFacturakDatabase()
        Dim chk As New Global.LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
        chk.StartConnectionsAndTransactions()
        DataAccess.SqlHelper.CHKConnections = chk
        Try
            Dim dt = New Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_BaseDataObject With {.ConnectionString = cs}.ExecuteDatatable("select 1 as Uno", Nothing, Nothing)
            Assert.Equal(1, dt.Rows.Count)
        Finally
            DataAccess.SqlHelper.CHKConnections = Nothing
            chk.TransactionEbook.Rollback()
            chk.ConnectionEbook.Dispose()
        End Try
    End Sub
End Class
