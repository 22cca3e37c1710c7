/*
 * Checks that CFD33 writes the Carta Porte 2.0 complement into both the original string and the
 * XML, writes one element per repeated child, puts notary complement elements under the right
 * parent, and names absent mandatory fields. Every test starts from Traslado and changes only what
 * its case needs. It then calls GeneraCadena, GeneraArchivoXml or VerificarCamposMandatorios with
 * a default ConfiguracionEntity. GeneraArchivoXml returns UTF-8 bytes, which the tests decode to
 * text and, before parsing, strip of a leading byte order mark.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using CFDLib;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CP = CFDLib.Entities.Complementos.CartaPorte20;
using Xunit;

public class CartaPorte20Cfd33Tests
{
    /// <summary>
    /// Builds a new voucher on each call, so a test may change it without touching others. Its
    /// certificate and seal fields are already set. Its figures agree: the single good weighs 10
    /// kg, equal to PesoBrutoTotal, and the destination's DistanciaRecorrida of 120.5 equals
    /// TotalDistRec.
    /// </summary>
    private static Comprobante Traslado()
    {
        // One address object is shared by the origin and the destination, so both locations
        // serialize the same Domicilio.
        var dom = new CP.CartaPorteUbicacionDomicilio { Estado = "JAL", Pais = "MEX", CodigoPostal = "45100" };
        return new Comprobante
        {
            Version = "3.3", Fecha = new DateTime(2022, 5, 10, 12, 30, 0), Serie = "T", Folio = "7", Moneda = "XXX", TipoDeComprobante = "T",
            LugarExpedicion = "45100", NoCertificado = "30001000000400002434", Certificado = "MIIB", Sello = "abc",
            Emisor = new Emisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" },
            Receptor = new Receptor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", UsoCFDI = "P01" },
            Conceptos = new Conceptos { Concepto = new List<Concepto> { new Concepto { ClaveProdServ = "78101800", Cantidad = 1m, ClaveUnidad = "E48", Descripcion = "Flete" } } },
            Complemento = new Complemento
            {
                CartaPorte20 = new CP.CartaPorte
                {
                    Version = "2.0", TranspInternac = CP.CartaPorteTranspInternac.No, TotalDistRec = 120.5m,
                    Ubicaciones = new[]
                    {
                        new CP.CartaPorteUbicacion { TipoUbicacion = CP.CartaPorteUbicacionTipoUbicacion.Origen, RFCRemitenteDestinatario = "EKU9003173C9", FechaHoraSalidaLlegada = "2022-05-10T08:00:00", Domicilio = dom },
                        new CP.CartaPorteUbicacion { TipoUbicacion = CP.CartaPorteUbicacionTipoUbicacion.Destino, RFCRemitenteDestinatario = "EKU9003173C9", FechaHoraSalidaLlegada = "2022-05-10T12:00:00", DistanciaRecorrida = 120.5m, Domicilio = dom }
                    },
                    Mercancias = new CP.CartaPorteMercancias
                    {
                        PesoBrutoTotal = 10m, UnidadPeso = "KGM", NumTotalMercancias = 1,
                        Mercancia = new[] { new CP.CartaPorteMercanciasMercancia { BienesTransp = "10101500", Descripcion = "Animales", Cantidad = 2m, ClaveUnidad = "H87", PesoEnKg = 10m } },
                        Autotransporte = new CP.CartaPorteMercanciasAutotransporte
                        {
                            PermSCT = "TPAF01", NumPermisoSCT = "NumPermisoSCT",
                            IdentificacionVehicular = new CP.CartaPorteMercanciasAutotransporteIdentificacionVehicular { ConfigVehicular = "C2", PlacaVM = "501AAA", AnioModeloVM = 2020 },
                            Seguros = new CP.CartaPorteMercanciasAutotransporteSeguros { AseguraRespCivil = "SW Seguros", PolizaRespCivil = "123456789" }
                        }
                    },
                    FiguraTransporte = new[] { new CP.CartaPorteTiposFigura { TipoFigura = "01", RFCFigura = "URE180429TM6", NumLicencia = "NumLicencia" } }
                }
            }
        };
    }

    // CFD33's Carta Porte 2.0 writer serves both the XML and the original string; the seal is only
    // good when both carry the complement.
    [Fact]
    public void CartaPorte20_goes_into_both_the_original_string_and_the_XML_of_a_CFDI33()
    {
        var config = new ConfiguracionEntity();
        // Each call gets its own Traslado with equal content, so the original string and the XML
        // are built from the same data.
        string cadena = new CFD33().GeneraCadena(Traslado(), 2, config);
        string xml = Encoding.UTF8.GetString(new CFD33().GeneraArchivoXml(Traslado(), 2, config));

        // The chain is pipe-separated in schema order: version, TranspInternac, TotalDistRec
        // formatted with two decimals (120.5 becomes 120.50), then the first location's type, RFC
        // and departure time.
        Assert.Contains("|2.0|No|120.50|Origen|EKU9003173C9|2022-05-10T08:00:00|", cadena);
        // Vehicle identification shows in the chain as the plate followed directly by the model
        // year.
        Assert.Contains("|501AAA|2020|", cadena);
        // The complement's root element carries the cartaporte20 prefix and its attributes in
        // exactly this order, with the distance again written as 120.50.
        Assert.Contains("<cartaporte20:CartaPorte Version=\"2.0\" TranspInternac=\"No\" TotalDistRec=\"120.50\">", xml);
        Assert.Contains("PlacaVM=\"501AAA\"", xml);
    }

    // Each identification guide of a good is an element of its own.
    [Fact]
    public void Two_identification_guides_of_a_good_make_two_elements()
    {
        Comprobante c = Traslado();
        // Two guides, weighing 4 and 6, become the good's guide list; the rest of the voucher
        // stays as Traslado built it.
        c.Complemento.CartaPorte20.Mercancias.Mercancia[0].GuiasIdentificacion = new[]
        {
            new CP.CartaPorteMercanciasMercanciaGuiasIdentificacion { NumeroGuiaIdentificacion = "GUIA000001", DescripGuiaIdentificacion = "Caja 1", PesoGuiaIdentificacion = 4m },
            new CP.CartaPorteMercanciasMercanciaGuiasIdentificacion { NumeroGuiaIdentificacion = "GUIA000002", DescripGuiaIdentificacion = "Caja 2", PesoGuiaIdentificacion = 6m }
        };
        string xml = Encoding.UTF8.GetString(new CFD33().GeneraArchivoXml(c, 2, new ConfiguracionEntity()));

        // Each guide is a separate self-closing element with its attributes in declared order;
        // PesoGuiaIdentificacion prints as 4, not 4.00, unlike TotalDistRec.
        Assert.Contains("<cartaporte20:GuiasIdentificacion NumeroGuiaIdentificacion=\"GUIA000001\" DescripGuiaIdentificacion=\"Caja 1\" PesoGuiaIdentificacion=\"4\" />", xml);
        Assert.Contains("<cartaporte20:GuiasIdentificacion NumeroGuiaIdentificacion=\"GUIA000002\" DescripGuiaIdentificacion=\"Caja 2\" PesoGuiaIdentificacion=\"6\" />", xml);
    }

    // A notary complement with no properties still closes DescInmuebles before DatosOperacion.
    [Fact]
    public void DatosOperacion_of_a_notary_complement_without_properties_is_not_inside_DescInmuebles()
    {
        Comprobante c = Traslado();
        // The whole complement is replaced, so only the notary complement is written, with an
        // empty DescInmuebles list and a filled DatosOeracion.
        c.Complemento = new Complemento
        {
            NotariosPublicos = new CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity
            {
                Version = "1.0", DescInmuebles = new List<CFDLib.Entities.NotariosPublicosEntity.DescInmueble>(),
                DatosOeracion = new CFDLib.Entities.NotariosPublicosEntity.DatosOperacion { NumInstrumentoNotarial = 5, FechaInstNotarial = new DateTime(2022, 5, 10), MontoOperacion = 100m, Subtotal = 100m, IVA = 16m }
            }
        };
        // Encoding.UTF8.GetString keeps a leading byte order mark as a character, so it is trimmed
        // before XDocument.Parse.
        XDocument xml = XDocument.Parse(Encoding.UTF8.GetString(new CFD33().GeneraArchivoXml(c, 2, new ConfiguracionEntity())).TrimStart('\uFEFF'));

        // Matching by local name ignores the namespace prefix; Single also fails the test if
        // DatosOperacion is missing or written twice.
        XElement datos = xml.Descendants().Single(e => e.Name.LocalName == "DatosOperacion");
        Assert.Equal("NotariosPublicos", datos.Parent.Name.LocalName);
    }

    // GeneraFacturaEx checks the mandatory fields before it seals, so Sello is still unset there.
    [Fact]
    public void VerificarCamposMandatorios_reports_an_absent_Moneda_of_an_unsealed_CFDI33()
    {
        Comprobante c = Traslado();
        // With both Sello and Moneda null, the expected message lists only Moneda, so Sello is not
        // among the fields this check requires.
        c.Sello = null;
        c.Moneda = null;
        // Assert.Throws demands the exact type Exception, so a subclass thrown by the check would
        // fail the test.
        var ex = Assert.Throws<Exception>(() => new CFD33().VerificarCamposMandatorios(c, new ConfiguracionEntity()));
        Assert.Equal("Faltan Campos mandatorios: Moneda", ex.Message);
    }
}
