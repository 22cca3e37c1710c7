using ImportCore.Import;
using ImportCore.Loader;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using Xunit;

namespace ImportCore.Tests
{
    public class LoaderDataSetTests : IDisposable
    {
        private const string Company = "AAA010101AAA";
        private readonly string dir = Path.Combine(Path.GetTempPath(), "importcore-" + Guid.NewGuid().ToString("N"));

        public LoaderDataSetTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        private string Write(string name, string tipo, string emisor, string receptor, string uuid, string conceptos, string complemento = "")
        {
            string xml = "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/4\" xmlns:pago20=\"http://www.sat.gob.mx/Pagos20\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\"" +
                " Version=\"4.0\" Serie=\"A\" Folio=\"7\" Fecha=\"2024-03-05T10:00:00\" FormaPago=\"03\" SubTotal=\"100.00\" Moneda=\"MXN\" Total=\"116.00\"" +
                " TipoDeComprobante=\"" + tipo + "\" MetodoPago=\"PUE\" LugarExpedicion=\"64000\">" +
                "<cfdi:Emisor Rfc=\"" + emisor + "\" Nombre=\"EMISORA\" RegimenFiscal=\"601\"/>" +
                "<cfdi:Receptor Rfc=\"" + receptor + "\" Nombre=\"RECEPTORA\" DomicilioFiscalReceptor=\"01000\" RegimenFiscalReceptor=\"601\" UsoCFDI=\"G03\"/>" +
                "<cfdi:Conceptos>" + conceptos + "</cfdi:Conceptos><cfdi:Impuestos TotalImpuestosTrasladados=\"16.00\"><cfdi:Traslados>" +
                "<cfdi:Traslado Base=\"100\" Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>" +
                "<cfdi:Complemento>" + complemento + "<tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"" + uuid + "\" FechaTimbrado=\"2024-04-01T09:00:00\" RfcProvCertif=\"SAT970701NN3\"/></cfdi:Complemento>" +
                "</cfdi:Comprobante>";
            string path = Path.Combine(dir, name);
            File.WriteAllText(path, xml);
            return path;
        }

        private static LoaderDataSet Loader(bool clients = false)
        {
            var loader = new LoaderDataSet("");
            loader.SetConfigImport(new LoaderSettingsDto
            {
                ImportType = TypesEnums.TypeImport.Plain, KeepFiles = true, User = "tester", RFCCompany = Company, Clients = clients,
                TipoFecha = "Fecha de Timbrado",
                Aroupings = new List<AroupingsDto> { new AroupingsDto { Id = 5, Source = "Clientes", TypeCFDI = "ingreso" },
                                                     new AroupingsDto { Id = 9, Source = "Proveedores", TypeCFDI = "pago" } }
            });
            loader.InitConfig();
            return loader;
        }

        private const string Concepto = "<cfdi:Concepto ClaveProdServ=\"01010101\" NoIdentificacion=\"P1\" Cantidad=\"2\" ClaveUnidad=\"H87\" Descripcion=\"Tornillo\" ValorUnitario=\"50\" Importe=\"100\" ObjetoImp=\"02\"/>";

        [Fact]
        public void Load_IssuedInvoice_FillsMasterHeaderLinesTaxesAndClient()
        {
            var loader = Loader(clients: true);
            DataSet ds = loader.Load(new List<string> { Write("a.xml", "I", Company, "BBB020202BBB", "uuid-a", Concepto) });

            DataRow m = ds.Tables["gMaestra"].Rows[0];
            Assert.Equal(new object[] { "UUID-A", "Clientes", "ingreso", 5d, "Abril", 2024d, 116d, "tester" },
                new[] { m["UUID"], m["Origen"], m["TipoComprobante"], m["AgrupacionId"], m["Mes"], m["Anio"], m["Total"], m["USUARIO"] });
            DataRow enc = ds.Tables["gComprobanteENC"].Rows[0];
            Assert.Equal(1d, enc["IdgMaestra"]);
            Assert.Equal("BBB020202BBB", enc["ReceptorRFC"]);
            DataRow det = ds.Tables["gComprobanteDET"].Rows[0];
            Assert.Equal(new object[] { "Tornillo", 2d, 100d, 1m }, new[] { det["Descripcion"], det["Cantidad"], det["Importe"], det["NUM_DOC"] });
            DataRow iva = ds.Tables["ImpuestosTraslados"].Rows[0];
            Assert.Equal(new object[] { 1d, "002", "Tasa", 0.16, 16d, 100d }, new[] { iva["IdComprobante"], iva["Clave_Impuesto"], iva["Tipo Factor"], iva["tasa"], iva["importe"], iva["Base"] });
            Assert.Equal("BBB020202BBB", loader.GetDsAditionals().Tables["eClient"].Rows[0]["RFC"]);
            Assert.Equal(0, ds.Tables["FailImportXml"].Rows.Count);
        }

        [Fact]
        public void Load_ReceivedPayment_SecondPagoBecomesItsOwnMasterDocument()
        {
            string pagos = "<pago20:Pagos Version=\"2.0\"><pago20:Totales MontoTotalPagos=\"300\"/>" +
                "<pago20:Pago FechaPago=\"2024-03-01T00:00:00\" FormaDePagoP=\"03\" MonedaP=\"MXN\" Monto=\"100\">" +
                "<pago20:DoctoRelacionado IdDocumento=\" DOC1 \" MonedaDR=\"MXN\" NumParcialidad=\"1\" ImpSaldoAnt=\"100\" ImpPagado=\"100\" ImpSaldoInsoluto=\"0\" ObjetoImpDR=\"01\"/></pago20:Pago>" +
                "<pago20:Pago FechaPago=\"2024-03-02T00:00:00\" FormaDePagoP=\"03\" MonedaP=\"MXN\" Monto=\"200\"/></pago20:Pagos>";
            var loader = Loader();
            DataSet ds = loader.Load(new List<string> { Write("p.xml", "P", "CCC030303CCC", Company, "UUID-P", "", pagos) });

            DataTable m = ds.Tables["gMaestra"];
            Assert.Equal(2, m.Rows.Count);
            Assert.Equal(new object[] { "UUID-P", "Proveedores", 9d, 100d }, new[] { m.Rows[0]["UUID"], m.Rows[0]["Origen"], m.Rows[0]["AgrupacionId"], m.Rows[0]["MontoPago"] });
            Assert.Equal(new object[] { "UUID-P-1", "Proveedores", "CCC030303CCC", 200d }, new[] { m.Rows[1]["UUID"], m.Rows[1]["Origen"], m.Rows[1]["RFCEmisor"], m.Rows[1]["MontoPago"] });
            DataTable pago = ds.Tables["ComplementosPagosPago"];
            Assert.Equal(new[] { 1d, 2d }, new[] { Convert.ToDouble(pago.Rows[0]["OperacionId"]), Convert.ToDouble(pago.Rows[1]["OperacionId"]) });
            Assert.Equal("DOC1", ds.Tables["ComplementosPagosDoctoRelacionado"].Rows[0]["IdDocumento"]);
            Assert.Equal(1, ds.Tables["ComplementosPagosTotales"].Rows.Count);
        }

        [Fact]
        public void Load_StoredUUID_IsReplacedOnlyWhenOverwriting()
        {
            // Needs the SQL Server stand-in on 127.0.0.1,1433 (started by .ci/run).
            const string cs = "Data Source=127.0.0.1,1433;Initial Catalog=ImportCoreTests;User ID=sa;Password=sa;Pooling=false";
            using (var cn = new SqlConnection(cs.Replace("ImportCoreTests", "master")))
            {
                cn.Open();
                try { new SqlCommand("create database ImportCoreTests", cn).ExecuteNonQuery(); } catch (SqlException e) when (e.Number == 1801) { }
                cn.ChangeDatabase("ImportCoreTests");
                new SqlCommand("if object_id('dbENC_gMaestra') is not null drop table dbENC_gMaestra; create table dbENC_gMaestra (NUM_DOC int, UUID nvarchar(50)); insert into dbENC_gMaestra values (42, 'UUID-S')", cn).ExecuteNonQuery();
            }
            string file = Write("s.xml", "I", Company, "BBB020202BBB", "uuid-s", Concepto);
            foreach (bool overwrite in new[] { false, true })
            {
                var loader = Loader();
                loader.LoaderSettings.Overwrite = overwrite;
                loader.SetLoaderQuery(cs, "dbENC_gMaestra", "UUID");
                DataSet ds = loader.Load(new List<string> { file });
                Assert.Equal(overwrite ? 1 : 0, ds.Tables["gMaestra"].Rows.Count);
                Assert.Equal(overwrite ? 0 : 1, ds.Tables["FailImportXml"].Rows.Count);
                Assert.Equal(overwrite ? new object[] { 42m, "UUID-S" } : null, overwrite ? loader.dtUUIDsExistentes.Rows[0].ItemArray : null);
            }
        }

        [Fact]
        public void Load_RefusedDocuments_GoToFailImportXmlWithoutRows()
        {
            var loader = Loader();
            string foreign = Write("f.xml", "I", "DDD040404DDD", "EEE050505EEE", "UUID-F", Concepto);
            string noGroup = Write("g.xml", "E", Company, "BBB020202BBB", "UUID-G", Concepto);
            string broken = Path.Combine(dir, "b.xml");
            File.WriteAllText(broken, "<cfdi:Comprobante");
            DataSet ds = loader.Load(new List<string> { foreign, noGroup, broken });

            DataTable fail = ds.Tables["FailImportXml"];
            Assert.Equal(3, fail.Rows.Count);
            Assert.Contains("no es emitido ni recibido", (string)fail.Rows[0]["ErrorMessage"]);
            Assert.Contains("Sin Clasificar", (string)fail.Rows[1]["ErrorMessage"]);
            Assert.Equal(broken, fail.Rows[2]["Path"]);
            Assert.Equal(0, ds.Tables["gMaestra"].Rows.Count);
            Assert.Equal(0, ds.Tables["gComprobanteENC"].Rows.Count);
        }
    }
}
