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
    Private Shared Function NewCsd(dir As String, tag As String) As String()
        Dim Serial As String = "300010000005" & New Random().Next(10000000, 99999999).ToString()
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

    ''' <summary>Facturak's books, the company, its certificate (through the certificates screen's processing), serie A and a saved pre-invoice of two lines.</summary>
    Friend Shared Function NewPreInvoice(ByRef cs As String, ByRef serie As CLS_SerieInfo) As CLS_OperacionInfo
        cs = OperacionTests.NewDatabase()
        OperacionTests.SetUpFacturak(cs)
        ' The client's configuration (the project administrator's first-time wizard keeps it in the Estuder database).
        [GLOBAL].CONFIG.EstuderConnectionString = cs
        [GLOBAL].CONFIG.LicenseCode = "1"
        [GLOBAL].CONFIG.ProjectCode = "1"
        Call New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().Save(New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo With {.ClientName = "ESCUELA KEMPER URGATE"})
        Dim book As New CLS_Book(cs)
        ' Books of the setup's list (CLS_eFacturacion.GetDefaultBookStruct) that this job reads.
        book.VerifyBookStruct(New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompanyInfoBookStructure("Facturak"))
        book.VerifyBookStruct(New CLS_CertificadoBAL().GetCertificateBookStructure("Facturak"))
        Call New CLS_CertificadoBAL().AlterTableCertificateTable()
        book.VerifyBookStruct(New CLS_FoliosControlBAL().GetBookStructure("Facturak"))
        book.VerifyBookStruct(New CLS_FoliosConsumidos_BAL().GetBookStructure("Facturak"))
        Interfaces.CLS_InvoiceControlBAL.CreateInvoiceControlTable()
        CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName, New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("rfc", Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String),
            New CLS_FieldValues("razonSocial", "ESCUELA KEMPER URGATE", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String),
            New CLS_FieldValues("codigoPostal", "42501", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String)}, Nothing, cs)
        Dim config = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        config.RegimenFiscal = "601"
        Call New DataLayer.CLS_GeneralConfigDAO().Update(config)
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim csd = NewCsd(dir, "csd")
        Dim certBal As New CLS_CertificadoBAL With {.ConnectionString = cs, .TempPath = dir}
        Dim cert = certBal.ProcessCertificatePrivateFile(New CLS_CertificadoInfo With {.CetificateFile = csd(0), .KeyFile = csd(1), .Password = "12345678a"})
        cert.Active = True
        certBal.Save(cert)

        serie = New CLS_SerieInfo With {.Serie = "A", .Rfc = Rfc, .OperationType = TypeCFD.Ingreso, .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
            .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}
        Call New CLS_SerieBAL With {.ConnectionString = cs}.Save(serie)
        Dim op As New CLS_OperacionInfo With {.FolioSerie = "A", .FormaPago = "01", .MetodoPago = "PUE", .Moneda = "MXN", .UsoCFDI = "S01",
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
End Class
