/*
 * Checks LoaderDataSet, which reads stamped CFDI files into a DataSet with gMaestra,
 * gComprobanteENC and FailImportXml tables. It keeps the clients it adds in a second DataSet.
 * Write produces each input from one 4.0 template, and Loader configures a loader with
 * SetConfigImport before InitConfig. The tests cover the client an issued invoice adds, a UUID
 * already stored in SQL Server with and without overwriting, and a document that matches no
 * grouping.
 */
using ImportCore.Import;
using ImportCore.Loader;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Xunit;

namespace ImportCore.Tests
{
    public class LoaderDataSetTests : IDisposable
    {
        private const string Company = "AAA010101AAA";
        private readonly string dir = Path.Combine(Path.GetTempPath(), "importcore-" + Guid.NewGuid().ToString("N"));

        public LoaderDataSetTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>
        /// Only type, issuer, receiver, UUID, concepts and an optional complement vary. The totals
        /// of 100 and 116 and the single 16% tax are fixed, and the stamp is always the last child
        /// of Complemento.
        /// </summary>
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
            // Company is the importing company's RFC, and the two groupings pair Clientes with
            // ingreso documents under id 5 and Proveedores with pago documents under id 9.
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

        /// <summary>
        /// Two units at 50 make the Importe of 100 that matches the template's SubTotal.
        /// </summary>
        private const string Concepto = "<cfdi:Concepto ClaveProdServ=\"01010101\" NoIdentificacion=\"P1\" Cantidad=\"2\" ClaveUnidad=\"H87\" Descripcion=\"Tornillo\" ValorUnitario=\"50\" Importe=\"100\" ObjetoImp=\"02\"/>";

        // The Zalrevik import (CLS_ImportationBAL.Start, tested in the lib's tests) stores what the loader reads; its client
        // catalogue load needs SP_BulkInsertToTables, which nothing ships yet, so the client the loader adds is checked here.
        [Fact]
        public void Load_IssuedInvoice_AddsItsClientToTheCatalogue()
        {
            var loader = Loader(clients: true);
            // Company issues this income invoice, so its receiver is the one expected in the
            // client catalogue.
            loader.Load(new List<string> { Write("a.xml", "I", Company, "BBB020202BBB", "uuid-a", Concepto) });

            Assert.Equal("BBB020202BBB", loader.GetDsAditionals().Tables["eClient"].Rows[0]["RFC"]);
        }

        [Fact]
        public void Load_StoredUUID_IsReplacedOnlyWhenOverwriting()
        {
            // Needs the SQL Server stand-in on 127.0.0.1,1433 (started by .ci/run).
            const string cs = "Data Source=127.0.0.1,1433;Initial Catalog=ImportCoreTests;User ID=sa;Password=sa;Pooling=false";
            // It connects to master first because the test database may not exist yet.
            using (var cn = new SqlConnection(cs.Replace("ImportCoreTests", "master")))
            {
                cn.Open();
                // SQL Server error 1801 means the database already exists, so a rerun carries on.
                try { new SqlCommand("create database ImportCoreTests", cn).ExecuteNonQuery(); } catch (SqlException e) when (e.Number == 1801) { }
                cn.ChangeDatabase("ImportCoreTests");
                // The table is rebuilt on each run with one row, NUM_DOC 42 and UUID-S in upper
                // case. The file's stamp says uuid-s, so the duplicate must be found although the
                // case differs.
                new SqlCommand("if object_id('dbENC_gMaestra') is not null drop table dbENC_gMaestra; create table dbENC_gMaestra (NUM_DOC int, UUID nvarchar(50)); insert into dbENC_gMaestra values (42, 'UUID-S')", cn).ExecuteNonQuery();
            }
            string file = Write("s.xml", "I", Company, "BBB020202BBB", "uuid-s", Concepto);
            // The same file is loaded twice with a fresh loader, first keeping the stored UUID and
            // then overwriting it.
            foreach (bool overwrite in new[] { false, true })
            {
                var loader = Loader();
                // Overwrite is changed on LoaderSettings after InitConfig has already run.
                loader.LoaderSettings.Overwrite = overwrite;
                // Names the connection, table and column where the loader looks up UUIDs already
                // stored.
                loader.SetLoaderQuery(cs, "dbENC_gMaestra", "UUID");
                DataSet ds = loader.Load(new List<string> { file });
                // Without overwriting, the document lands only in FailImportXml; with it, the
                // document gets a gMaestra row.
                Assert.Equal(overwrite ? 1 : 0, ds.Tables["gMaestra"].Rows.Count);
                Assert.Equal(overwrite ? 0 : 1, ds.Tables["FailImportXml"].Rows.Count);
                // When overwriting, dtUUIDsExistentes holds the stored row, with NUM_DOC back as
                // the decimal 42 although the column is int; otherwise both sides are null.
                Assert.Equal(overwrite ? new object[] { 42m, "UUID-S" } : null, overwrite ? loader.dtUUIDsExistentes.Rows[0].ItemArray : null);
            }
        }

        [Fact]
        public void Load_DocumentOfNoGroup_GoesToFailImportXmlWithoutRows()
        {
            var loader = Loader();
            // An egreso issued by Company matches neither grouping, ingreso or pago.
            DataSet ds = loader.Load(new List<string> { Write("g.xml", "E", Company, "BBB020202BBB", "UUID-G", Concepto) });

            DataTable fail = ds.Tables["FailImportXml"];
            // Exactly one failure row is expected, and its message contains Sin Clasificar.
            Assert.Contains("Sin Clasificar", (string)Assert.Single(fail.Rows.Cast<DataRow>())["ErrorMessage"]);
            Assert.Equal(0, ds.Tables["gMaestra"].Rows.Count);
            // Nothing from the rejected document reaches either table.
            Assert.Equal(0, ds.Tables["gComprobanteENC"].Rows.Count);
        }
    }
}
