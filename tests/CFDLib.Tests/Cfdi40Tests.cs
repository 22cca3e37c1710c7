/*
 * Covers CFDI 4.0 sealing through CFD40.GeneraFacturaEx, its refusal of an expired certificate,
 * its mandatory-field check, payroll subcontracting output, and Retenciones 2.0 sealing through
 * RetencionHandler.GeneraFacturaEx20. Sealing tests first call MakeCsd, which generates a
 * certificate and an encrypted key with BouncyCastle and converts them through
 * FirebirdCryptography. They then verify the seal with FacturaHandler.ValidateData against the
 * certificate file. xUnit creates a new class instance per test, so every test has its own
 * temporary directory, created in the constructor and removed in Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml.Linq;
using CFDLib;
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.Retenciones;
using Cryptography.Components;
using Org.BouncyCastle.Asn1.Pkcs;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Xunit;

public class Cfdi40Tests : IDisposable
{
    /// <summary>
    /// The N format gives the GUID as 32 hex digits without hyphens, keeping the directory name
    /// unique per instance.
    /// </summary>
    private readonly string dir = Path.Combine(Path.GetTempPath(), "cfdlib-tests-" + Guid.NewGuid().ToString("N"));
    /// <summary>
    /// The certificate's serial number is built from the ASCII bytes of this text. The tests expect
    /// the NoCertificado the program derives from that certificate to equal this text again.
    /// </summary>
    private const string Serial = "30001000000400002434";

    public Cfdi40Tests() { Directory.CreateDirectory(dir); }
    /// <summary>
    /// Any failure while deleting is swallowed, so cleanup never fails a test.
    /// </summary>
    public void Dispose() { try { Directory.Delete(dir, true); } catch { } }

    // A test CSD: RSA key (.key, PKCS#8 encrypted) and certificate (.cer) valid between the given dates,
    // turned into the signing-key file the way the program imports a certificate.
    private (CertificadoEntity cert, string keyFile, string cerFile) MakeCsd(DateTime from, DateTime to)
    {
        var gen = new RsaKeyPairGenerator();
        gen.Init(new KeyGenerationParameters(new SecureRandom(), 2048));
        AsymmetricCipherKeyPair pair = gen.GenerateKeyPair();
        var name = new X509Name("CN=ESCUELA KEMPER URGATE,O=ESCUELA KEMPER URGATE,C=MX");
        var cg = new X509V3CertificateGenerator();
        // BigInteger with sign 1 reads the bytes as an unsigned big-endian number.
        cg.SetSerialNumber(new BigInteger(1, Encoding.ASCII.GetBytes(Serial)));
        // Issuer and subject are the same name, and the certificate is signed with its own private
        // key, so it is self-signed.
        cg.SetIssuerDN(name); cg.SetSubjectDN(name);
        // The validity window comes from the arguments, which lets a test make a certificate that
        // has already expired.
        cg.SetNotBefore(from); cg.SetNotAfter(to);
        cg.SetPublicKey(pair.Public);
        var x509 = cg.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private));
        string cer = Path.Combine(dir, "csd.cer"), key = Path.Combine(dir, "csd.key");
        File.WriteAllBytes(cer, x509.GetEncoded());
        byte[] salt = new byte[8]; new SecureRandom().NextBytes(salt);
        // The .key file is a PKCS#8 EncryptedPrivateKeyInfo, protected with SHA and three-key
        // triple DES, the random 8-byte salt and 2048 iterations.
        File.WriteAllBytes(key, EncryptedPrivateKeyInfoFactory.CreateEncryptedPrivateKeyInfo(
            PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc.Id, "12345678a".ToCharArray(), salt, 2048,
            PrivateKeyInfoFactory.CreatePrivateKeyInfo(pair.Private)).GetEncoded());
        // ExtractAndEncryptPrivateKeyEx reads both files with the password and writes a key file
        // of its own into dir. Its serial number, data and key length fill the CertificadoEntity,
        // and sealing is given ResultKeyFile, not the PKCS#8 file.
        var info = new FirebirdCryptography().ExtractAndEncryptPrivateKeyEx(key, "12345678a", cer, dir);
        var entity = new CertificadoEntity { SerialNumber = info.SerialNumber, Data = info.Data, PrivateKeyLength = info.PrivateKeyLength };
        return (entity, info.ResultKeyFile, cer);
    }

    /// <summary>
    /// The amounts agree: one concept of 100 with 16% VAT of 16, so SubTotal 100 and Total 116.
    /// NoCertificado, Certificado and Sello are left unset, which the mandatory-field test relies
    /// on.
    /// </summary>
    private static Comprobante Invoice(DateTime fecha)
    {
        return new Comprobante
        {
            Version = "4.0", Fecha = fecha, FormaPago = "01", MetodoPago = "PUE", Moneda = "MXN", TipoDeComprobante = "I",
            ExportacionSAT = "01", LugarExpedicion = "42501", SubTotal = 100m, Total = 116m,
            Emisor = new Emisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" },
            Receptor = new Receptor { Rfc = "XAXX010101000", Nombre = "PUBLICO EN GENERAL", DomicilioFiscalReceptor = "42501", RegimenFiscalReceptor = "616", UsoCFDI = "S01" },
            Conceptos = new Conceptos
            {
                Concepto = new List<Concepto>
                {
                    new Concepto
                    {
                        ClaveProdServ = "01010101", Cantidad = 1m, ClaveUnidad = "H87", Descripcion = "Servicio", ValorUnitario = 100m, Importe = 100m, ObjetoImpuesto = "02",
                        Impuestos = new Impuestos { Traslados = new Traslados { Traslado = new List<Traslado> { new Traslado { Base = 100m, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = 0.16m, Importe = 16m } } } }
                    }
                }
            },
            Impuestos = new Impuestos { TotalImpuestosTraslados = 16m, Traslados = new Traslados { Traslado = new List<Traslado> { new Traslado { Base = 100m, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = 0.16m, Importe = 16m } } } }
        };
    }

    /// <summary>
    /// Serie and folio of the sealed voucher come from this entity, giving A and 101 in the chain.
    /// </summary>
    private static FoliosEntity Folios() { return new FoliosEntity { Serie = "A", NextFolio = 101 }; }

    [Fact]
    public void GeneraFacturaEx_builds_and_seals_a_CFDI40()
    {
        var csd = MakeCsd(DateTime.Now.AddYears(-1), DateTime.Now.AddYears(3));
        string xmlFile = Path.Combine(dir, "A101.xml");

        // Writes the sealed XML to xmlFile and returns the original string and the seal.
        CfdEntity cfd = new CFD40().GeneraFacturaEx(csd.cert, Folios(), Invoice(new DateTime(2024, 5, 10, 12, 30, 0)), csd.keyFile, xmlFile, new ConfiguracionEntity(), false);

        // The chain starts with two pipes and lists the root attributes in schema order. The
        // certificate number sits between FormaPago and SubTotal, and amounts have two decimals.
        Assert.StartsWith("||4.0|A|101|2024-05-10T12:30:00|01|" + Serial + "|100.00|MXN|116.00|I|01|PUE|42501|EKU9003173C9|ESCUELA KEMPER URGATE|601|XAXX010101000|", cfd.CadenaOriginal);
        Assert.EndsWith("||", cfd.CadenaOriginal);
        XElement root = XDocument.Load(xmlFile).Root;
        Assert.Equal("Comprobante", root.Name.LocalName);
        Assert.Equal("4.0", (string)root.Attribute("Version"));
        // The seal written into the file must equal the one returned.
        Assert.Equal(cfd.Sello, (string)root.Attribute("Sello"));
        Assert.Equal(Serial, (string)root.Attribute("NoCertificado"));
        // ValidateData checks the seal over the original string with the certificate's public key;
        // this case expects it to answer SHA256.
        Assert.Equal("SHA256", new FacturaHandler().ValidateData(csd.cerFile, cfd.CadenaOriginal, cfd.Sello));
    }

    [Fact]
    public void GeneraFacturaEx_refuses_to_seal_with_an_expired_certificate()
    {
        // The validity ended in the past and before the invoice date, so the certificate is
        // expired whichever of these dates the check compares.
        var csd = MakeCsd(new DateTime(2019, 1, 1), new DateTime(2023, 1, 1));
        var ex = Assert.Throws<Exception>(() => new CFD40().GeneraFacturaEx(csd.cert, Folios(), Invoice(new DateTime(2024, 5, 10, 12, 30, 0)), csd.keyFile, Path.Combine(dir, "x.xml"), new ConfiguracionEntity(), false));
        Assert.Equal("Certificado Expiro", ex.Message);
        // The refusal comes before the XML file is written.
        Assert.False(File.Exists(Path.Combine(dir, "x.xml")));
    }

    [Fact]
    public void VerificarCamposMandatorios_names_the_missing_fields()
    {
        Comprobante c = Invoice(new DateTime(2024, 5, 10, 12, 30, 0));
        // An empty RFC is reported as missing, just like a null one.
        c.Receptor.Rfc = "";
        c.Emisor = null;
        var ex = Assert.Throws<Exception>(() => new CFD40().VerificarCamposMandatorios(c, new ConfiguracionEntity()));
        // NoCertificado and Certificado are reported because Invoice never sets them. A null
        // Emisor is reported once as a whole, while a nested field gets a dotted path.
        Assert.Equal("Faltan Campos mandatorios: NoCertificado, Certificado, Emisor, Receptor.Rfc", ex.Message);
    }

    // Each subcontracting entry of a payroll receiver is a SubContratacion element of its own.
    [Fact]
    public void Two_subcontracting_entries_of_a_payroll_receiver_make_two_elements()
    {
        Comprobante c = Invoice(new DateTime(2024, 5, 10, 12, 30, 0));
        // The certificate and seal fields are set by hand because Invoice leaves them unset.
        c.NoCertificado = Serial; c.Certificado = "MIIB"; c.Sello = "abc";
        c.Complemento = new Complemento
        {
            NominaEntity12 = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>
            {
                new CFDLib.Entities.Complementos.Nomina12.NominaEntity
                {
                    TipoNomina = "O", FechaPago = new DateTime(2024, 5, 10), FechaInicialPago = new DateTime(2024, 5, 1), FechaFinalPago = new DateTime(2024, 5, 10), NumDiasPagados = 10m,
                    Receptor = new CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                    {
                        Curp = "XEXX010101HNEXXXA4", TipoContrato = "01", TipoRegimen = "02", NumEmpleado = "1", PeriodicidadPago = "04", ClaveEntFed = "JAL",
                        SubContrataciones = new List<CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity>
                        {
                            new CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity { RfcLabora = "EKU9003173C9", PorcentajeTiempo = 60m },
                            new CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity { RfcLabora = "URE180429TM6", PorcentajeTiempo = 40m }
                        }
                    }
                }
            }
        };
        XDocument xml = XDocument.Parse(Encoding.UTF8.GetString(new CFD40().GeneraArchivoXml(c, new ConfiguracionEntity())).TrimStart('\uFEFF'));

        var rfcs = new List<string>();
        // Elements are gathered in document order by local name, so the assertion checks both the
        // number and the order of the entries.
        foreach (XElement e in xml.Descendants()) if (e.Name.LocalName == "SubContratacion") rfcs.Add((string)e.Attribute("RfcLabora"));
        Assert.Equal(new[] { "EKU9003173C9", "URE180429TM6" }, rfcs);
    }

    [Fact]
    public void GeneraFacturaEx20_builds_and_seals_a_Retenciones20()
    {
        var csd = MakeCsd(DateTime.Now.AddYears(-1), DateTime.Now.AddYears(3));
        // The withheld amount is 10% of the base: 100 retained on 1000. The period sets both the
        // numeric months and their SAT codes.
        var ret = new RetencionesEntity
        {
            Retenciones = new BaseRetencionEntity { FechaExp = new DateTime(2024, 5, 10, 12, 30, 0), LugarExpRetenc = "42501", CveRetenc = "14" },
            Emisor = new CFDLib.Entities.Retenciones.EmisorEntity { RFCEmisor = "EKU9003173C9", NomDenRazSocE = "ESCUELA KEMPER URGATE", RegimenFiscalE = "601" },
            Receptor = new CFDLib.Entities.Retenciones.ReceptorEntity { Nacionalidad = "Nacional", Nacional = new RNacionalEntity { RFCRecep = "XAXX010101000", NomDenRazSocR = "PUBLICO EN GENERAL", DomicilioFiscalR = "42501" } },
            Periodo = new PeriodoEntity { MesIni = 1, MesFin = 1, MesIniSAT = "01", MesFinSAT = "01", Ejerc = 2024 },
            Totales = new TotalesEntity { MontoTotOperacion = 1000m, MontoTotGrav = 1000m, MontTotRet = 100m, ImpuestosRetenidos = new List<ImpRetenidos> { new ImpRetenidos { BaseRet = 1000m, Impuesto = "001", MontoRet = 100m, TipoPagoRet = "01", TipoPagoRetSAT = "01" } } }
        };

        CfdEntity cfd = new RetencionHandler().GeneraFacturaEx20(csd.cert, Folios(), ret, csd.keyFile, Path.Combine(dir, "R.xml"), new ConfiguracionEntity());

        // Version 2.0 comes first, then the certificate number and the folio 101 from Folios; the
        // assertion stops before the time of FechaExp.
        Assert.StartsWith("||2.0|" + Serial + "|101|2024-05-10T", cfd.CadenaOriginal);
        Assert.Contains("|EKU9003173C9|", cfd.CadenaOriginal);
        // The retention seal verifies with the same ValidateData used for invoices.
        Assert.Equal("SHA256", new FacturaHandler().ValidateData(csd.cerFile, cfd.CadenaOriginal, cfd.Sello));
    }
}
