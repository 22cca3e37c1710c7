/*
 * Checks the CFDI 4.0 path of Carta Porte 3.1: CFD40.GeneraArchivoXml writes the complement and
 * CLS_CartaPorte.GetCartaPorte reads it back into the same objects. A preview made by
 * CFD3.GetXMLWithFakeTimbre carries a test stamp that FacturaHandler.GetTimbreFiscalDigital
 * parses. Traslado builds a multi-stop transfer: one origin, two destinations, and two goods each
 * split between the destinations. It adds a truck with two trailers and two transport figures, so
 * the round trip shows whether arrays keep their length and order.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CFDLib;
using CFDLib.Bussines;
using CFDLib.Bussines.Complementos;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.Complementos;
using CP = CFDLib.Entities.Complementos.CartaPorte31;
using Xunit;

public class CartaPorte31Tests
{
    private static Comprobante Traslado()
    {
        // Each location gets its own address, differing only in postal code, so the postal codes
        // read back reveal the order of the locations.
        CP.CartaPorteUbicacionDomicilio Dom(string cp) => new CP.CartaPorteUbicacionDomicilio { Estado = "JAL", Pais = "MEX", CodigoPostal = cp };
        // Splits a good's quantity between two deliveries from OR000001 to DE000002 and DE000003,
        // the IDUbicacion values of the locations below; Entregas(30m, 20m) spreads the second
        // good's 50 units as 30 and 20.
        CP.CartaPorteMercanciasMercanciaCantidadTransporta[] Entregas(decimal a, decimal b) => new[]
        {
            new CP.CartaPorteMercanciasMercanciaCantidadTransporta { Cantidad = a, IDOrigen = "OR000001", IDDestino = "DE000002" },
            new CP.CartaPorteMercanciasMercanciaCantidadTransporta { Cantidad = b, IDOrigen = "OR000001", IDDestino = "DE000003" }
        };
        // The totals agree with the parts: PesoBrutoTotal 30 is the goods' 10 plus 20 kg,
        // NumTotalMercancias 2 counts the goods, and TotalDistRec 120.5 is the destinations' 100
        // plus 20.5. Unlike the 3.3 voucher, it also sets ExportacionSAT, the receiver's fiscal
        // address and regime, and the concept's ObjetoImpuesto.
        return new Comprobante
        {
            Version = "4.0", Fecha = new DateTime(2024, 5, 10, 12, 30, 0), Serie = "T", Folio = "7", Moneda = "XXX", TipoDeComprobante = "T",
            ExportacionSAT = "01", LugarExpedicion = "45100", NoCertificado = "30001000000400002434", Certificado = "MIIB", Sello = "abc",
            Emisor = new Emisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" },
            Receptor = new Receptor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", DomicilioFiscalReceptor = "45100", RegimenFiscalReceptor = "601", UsoCFDI = "S01" },
            Conceptos = new Conceptos { Concepto = new List<Concepto> { new Concepto { ClaveProdServ = "78101800", Cantidad = 1m, ClaveUnidad = "E48", Descripcion = "Flete", ObjetoImpuesto = "01" } } },
            Complemento = new Complemento
            {
                CartaPorte31 = new CP.CartaPorte
                {
                    Version = "3.1", IdCCP = "CCCBCD94-870A-4332-A52A-A52AA52AA52A", TranspInternac = CP.CartaPorteTranspInternac.No, TotalDistRec = 120.5m,
                    Ubicaciones = new[]
                    {
                        new CP.CartaPorteUbicacion { TipoUbicacion = CP.CartaPorteUbicacionTipoUbicacion.Origen, IDUbicacion = "OR000001", RFCRemitenteDestinatario = "EKU9003173C9", FechaHoraSalidaLlegada = "2024-05-10T08:00:00", Domicilio = Dom("45100") },
                        new CP.CartaPorteUbicacion { TipoUbicacion = CP.CartaPorteUbicacionTipoUbicacion.Destino, IDUbicacion = "DE000002", RFCRemitenteDestinatario = "EKU9003173C9", FechaHoraSalidaLlegada = "2024-05-10T12:00:00", DistanciaRecorrida = 100m, Domicilio = Dom("44100") },
                        new CP.CartaPorteUbicacion { TipoUbicacion = CP.CartaPorteUbicacionTipoUbicacion.Destino, IDUbicacion = "DE000003", RFCRemitenteDestinatario = "EKU9003173C9", FechaHoraSalidaLlegada = "2024-05-10T14:00:00", DistanciaRecorrida = 20.5m, Domicilio = Dom("45000") }
                    },
                    Mercancias = new CP.CartaPorteMercancias
                    {
                        PesoBrutoTotal = 30m, UnidadPeso = "KGM", NumTotalMercancias = 2,
                        Mercancia = new[]
                        {
                            new CP.CartaPorteMercanciasMercancia { BienesTransp = "10101500", Descripcion = "Animales", Cantidad = 2m, ClaveUnidad = "H87", PesoEnKg = 10m, CantidadTransporta = Entregas(1m, 1m) },
                            new CP.CartaPorteMercanciasMercancia { BienesTransp = "10121800", Descripcion = "Alimento", Cantidad = 50m, ClaveUnidad = "H87", PesoEnKg = 20m, CantidadTransporta = Entregas(30m, 20m) }
                        },
                        Autotransporte = new CP.CartaPorteMercanciasAutotransporte
                        {
                            PermSCT = "TPAF01", NumPermisoSCT = "NumPermisoSCT",
                            IdentificacionVehicular = new CP.CartaPorteMercanciasAutotransporteIdentificacionVehicular { ConfigVehicular = "C2", PesoBrutoVehicular = 3.5m, PlacaVM = "501AAA", AnioModeloVM = 2020 },
                            Seguros = new CP.CartaPorteMercanciasAutotransporteSeguros { AseguraRespCivil = "SW Seguros", PolizaRespCivil = "123456789" },
                            Remolques = new[] { new CP.CartaPorteMercanciasAutotransporteRemolque { SubTipoRem = "CTR004", Placa = "1AA2222" }, new CP.CartaPorteMercanciasAutotransporteRemolque { SubTipoRem = "CTR021", Placa = "3BB4444" } }
                        }
                    },
                    FiguraTransporte = new[]
                    {
                        new CP.CartaPorteTiposFigura { TipoFigura = "01", RFCFigura = "URE180429TM6", NumLicencia = "NumLicencia", NombreFigura = "Operador" },
                        new CP.CartaPorteTiposFigura { TipoFigura = "02", RFCFigura = "XIA190128J61", NombreFigura = "Propietario", PartesTransporte = new[] { new CP.CartaPorteTiposFiguraPartesTransporte { ParteTransporte = "PT01" } } }
                    }
                }
            }
        };
    }

    [Fact]
    public void CartaPorte31_written_in_the_CFDI_reads_back()
    {
        var config = new ConfiguracionEntity();
        // CFD40's GeneraArchivoXml takes only the voucher and the configuration, without the
        // numeric argument CFD33 takes.
        string xml = Encoding.UTF8.GetString(new CFD40().GeneraArchivoXml(Traslado(), config)).TrimStart('\uFEFF');

        // GetCartaPorte parses the XML text; Version reports the Carta Porte version it found and
        // CartaPorte31 holds the parsed complement.
        CLS_CartaPorte_Info info = new CLS_CartaPorte().GetCartaPorte(xml);

        Assert.Equal("3.1", info.Version);
        CP.CartaPorte cp = info.CartaPorte31;
        Assert.Equal(CP.CartaPorteTranspInternac.No, cp.TranspInternac);
        Assert.Equal(120.5m, cp.TotalDistRec);
        // Array.ConvertAll projects one field per element, and comparing whole arrays checks both
        // count and order.
        Assert.Equal(new[] { "45100", "44100", "45000" }, Array.ConvertAll(cp.Ubicaciones, u => u.Domicilio.CodigoPostal));
        Assert.Equal(CP.CartaPorteUbicacionTipoUbicacion.Destino, cp.Ubicaciones[2].TipoUbicacion);
        Assert.Equal(2, cp.Mercancias.NumTotalMercancias);
        Assert.Equal(new[] { "10101500", "10121800" }, Array.ConvertAll(cp.Mercancias.Mercancia, m => m.BienesTransp));
        // The second good's deliveries must come back as 30 and 20, to DE000002 and DE000003, as
        // Entregas wrote them.
        Assert.Equal(new[] { 30m, 20m }, Array.ConvertAll(cp.Mercancias.Mercancia[1].CantidadTransporta, c => c.Cantidad));
        Assert.Equal(new[] { "DE000002", "DE000003" }, Array.ConvertAll(cp.Mercancias.Mercancia[1].CantidadTransporta, c => c.IDDestino));
        Assert.Equal("501AAA", cp.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
        Assert.Equal(new[] { "1AA2222", "3BB4444" }, Array.ConvertAll(cp.Mercancias.Autotransporte.Remolques, r => r.Placa));
        Assert.Equal("URE180429TM6", cp.FiguraTransporte[0].RFCFigura);
        Assert.Equal("02", cp.FiguraTransporte[1].TipoFigura);
        // The second figure's nested PartesTransporte array is read back too.
        Assert.Equal("PT01", cp.FiguraTransporte[1].PartesTransporte[0].ParteTransporte);
    }

    [Fact]
    public void Preview_puts_a_test_stamp_that_GetTimbreFiscalDigital_reads()
    {
        string xml = Encoding.UTF8.GetString(new CFD40().GeneraArchivoXml(Traslado(), new ConfiguracionEntity())).TrimStart('\uFEFF');

        // GetXMLWithFakeTimbre works on the XML text, here a 4.0 document even though it is called
        // on CFD3.
        string preview = new CFD3().GetXMLWithFakeTimbre(xml);
        TimbreFiscalDigitalEntity tfd = new FacturaHandler().GetTimbreFiscalDigital(preview);

        // The fake stamp carries a fixed UUID and a fixed stamping date, so exact values can be
        // asserted.
        Assert.Equal("33333333-TEST-TEST-TEST-333333333333", tfd.UUID);
        Assert.Equal(new DateTime(2011, 1, 1), tfd.FechaTimbrado);
    }
}
