/*
 * Reads CFDI 4.0 XML files into in-memory DataSets that an importer then writes to the database.
 * The caller sets the settings with SetConfigImport, may call SetLoaderQuery to enable the
 * stored-UUID check, and then calls Load, which builds the tables on first use. For each file,
 * Load deserializes the voucher, takes its TimbreFiscalDigital and hands it to LoadComprobante.
 * LoadComprobante decides the origin, the grouping and the date, then fills gMaestra, the header,
 * detail, tax and payment tables and the catalogs. Row numbers come from each table's current row
 * count, so tables must only grow while a load runs.
 */
using CFDlibSerializer.Entities.Cfd40;
using ImportCore.Import;
using ImportCore.SQL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;

namespace ImportCore.Loader
{
    /// <summary>
    /// Reads CFDI 4.0 files into the import tables (TablesSchemas.StructureGenericDataset) and the
    /// catalog tables (StructureAditionalsDataset). Rows get local numbers 1, 2, 3... that the
    /// importer shifts by each book's folio. A file that cannot be loaded adds a FailImportXml row
    /// and nothing else.
    /// </summary>
    public partial class LoaderDataSet
    {
        /// <summary>
        /// Indexed by fecha.Month - 1, so March (Month 3) gives index 2, "Marzo".
        /// </summary>
        private static readonly string[] Meses = { "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
        /// <summary>
        /// Only set when the constructor gets a connection string; LoadComprobante uses it just as
        /// the fallback lookup for the "Sin Clasificar" grouping.
        /// </summary>
        private readonly CLS_LoaderQuerys Querys;
        /// <summary>
        /// Stays null until SetLoaderQuery is called, and while null LoadComprobante skips the
        /// stored-UUID check.
        /// </summary>
        private CLS_LoaderQuerys LoaderQuery;
        /// <summary>
        /// Catalog tables (eProduct, eClient, eSupplier, AditionalBooksMaster) filled by
        /// AddAditional and handed out by GetDsAditionals.
        /// </summary>
        private DataSet dsAditionals;

        /// <summary>Without a connection string the groupings come only from LoaderSettings.</summary>
        public LoaderDataSet(string connectionString)
        {
            if (!string.IsNullOrEmpty(connectionString)) Querys = new CLS_LoaderQuerys(connectionString);
        }

        public ImportMessagesDto ImportMessage { get; set; } = new ImportMessagesDto();
        public LoaderSettingsDto LoaderSettings { get; private set; } = new LoaderSettingsDto();
        public DataSet data { get; private set; }
        /// <summary>NUM_DOC and UUID of stored documents that this load replaces.</summary>
        public DataTable dtUUIDsExistentes { get; private set; }

        /// <summary>
        /// Load reads these settings for every file, so they must be set before Load is called.
        /// </summary>
        public void SetConfigImport(LoaderSettingsDto settings)
        {
            LoaderSettings = settings;
        }

        /// <summary>Stored UUIDs are looked up in TableName.FieldName; without it none is.</summary>
        public void SetLoaderQuery(string connectionString, string TableName, string FieldName)
        {
            LoaderQuery = new CLS_LoaderQuerys(connectionString, TableName, FieldName);
        }

        /// <summary>
        /// Replaces all three DataSets, so calling it between loads drops earlier rows and
        /// numbering restarts at 1.
        /// </summary>
        public void InitConfig()
        {
            data = TablesSchemas.StructureGenericDataset();
            dsAditionals = TablesSchemas.StructureAditionalsDataset();
            dtUUIDsExistentes = TablesSchemas.UUIDExistentes();
        }

        public DataSet GetDsAditionals()
        {
            return dsAditionals;
        }

        public DataSet Load(List<string> files)
        {
            // Builds the tables only on the first Load; later calls append, and numbering carries
            // on from the existing row counts.
            if (data == null) InitConfig();
            ImportMessage.Total = files.Count;
            foreach (string file in files)
            {
                ImportMessage.Title = "Leyendo " + Path.GetFileName(file);
                ImportMessage.Content = string.Format("{0} de {1}", ImportMessage.Counter, files.Count);
                // Declared outside the try so the catch can record whatever was read before the
                // failure; both stay null if reading or deserializing failed.
                string xml = null, uuid = null;
                try
                {
                    xml = File.ReadAllText(file);
                    Comprobante cfdi = CFDlibSerializer.Serializer.V40.Deserialize(xml);
                    // A voucher without Complemento or Any gives null here and is rejected on the
                    // next line.
                    XmlElement tfd = cfdi.Complemento?.Any?.FirstOrDefault(e => e.LocalName == "TimbreFiscalDigital");
                    if (tfd == null) throw new Exception("El comprobante no tiene TimbreFiscalDigital.");
                    // Upper-cased so the stored-UUID lookup and every row use one spelling.
                    uuid = tfd.GetAttribute("UUID").ToUpper();
                    int idgMaestra = LoadComprobante(cfdi, tfd, uuid, xml);
                    // Columns are UUID, status, path and the gMaestra number as text; a failed
                    // file stores null in the last one.
                    data.Tables["ResumeImport"].Rows.Add(uuid, "Importado", file, idgMaestra.ToString());
                    // Only files that loaded can be deleted; failed files stay where they are.
                    if (!LoaderSettings.KeepFiles) File.Delete(file);
                }
                catch (Exception ex)
                {
                    DataTable fail = data.Tables["FailImportXml"];
                    // Failures are numbered by their own table, so the third failed file gets
                    // CVE_ENC and NUM_DOC 3.
                    int n = fail.Rows.Count + 1;
                    DataRow row = fail.NewRow();
                    row["CVE_ENC"] = n; row["NUM_DOC"] = n; row["FHA_ALTA"] = DateTime.Now; row["USUARIO"] = LoaderSettings.User;
                    row["NUMDOCPADRE"] = 0; row["BLQPADRE"] = 0; row["CONT_ENC"] = 1;
                    row["UUID"] = uuid; row["Path"] = file; row["Content"] = xml;
                    row["DateImport"] = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"); row["ErrorMessage"] = ex.Message;
                    fail.Rows.Add(row);
                    data.Tables["ResumeImport"].Rows.Add(uuid, ex.Message, file, null);
                    // The failed file is copied into the error folder, overwriting any file with
                    // the same name there; the original is left in place.
                    if (!string.IsNullOrEmpty(LoaderSettings.FolderErrorsDefault) && File.Exists(file))
                    {
                        Directory.CreateDirectory(LoaderSettings.FolderErrorsDefault);
                        File.Copy(file, Path.Combine(LoaderSettings.FolderErrorsDefault, Path.GetFileName(file)), true);
                    }
                }
            }
            return data;
        }

        /// <summary>
        /// Checks the document (origin by the company RFC, stored UUID, grouping, date) before it
        /// writes any row, then fills gMaestra, gComprobanteENC/DET, the payments and the catalogs.
        /// </summary>
        private int LoadComprobante(Comprobante cfdi, XmlElement tfd, string uuid, string xml)
        {
            // A null company RFC becomes "", so documents whose emitter and receiver RFCs are not
            // empty fall through to the exception below.
            string rfc = LoaderSettings.RFCCompany ?? "";
            string origen;
            // The emitter is checked first, so a document issued by the company to itself counts
            // as issued; issued payroll (N) maps to ReciboNET and any other issued type to
            // Facturak.
            if (string.Equals(cfdi.Emisor?.Rfc, rfc, StringComparison.OrdinalIgnoreCase))
                origen = cfdi.TipoDeComprobante == c_TipoDeComprobante.N ? TypesEnums.OrigenDatos.ReciboNET : TypesEnums.OrigenDatos.Facturak;
            else if (string.Equals(cfdi.Receptor?.Rfc, rfc, StringComparison.OrdinalIgnoreCase))
                origen = TypesEnums.OrigenDatos.ValidaNET;
            else
                throw new Exception(string.Format("El comprobante {0} no es emitido ni recibido por la empresa {1}.", uuid, rfc));

            // Uses the enum's ordinal as the index: ordinal 0 gives "ingreso" and ordinal 4 gives
            // "pago".
            string tipo = new[] { "ingreso", "egreso", "traslado", "nomina", "pago" }[(int)cfdi.TipoDeComprobante];
            // With Overwrite the stored document's number and UUID go to dtUUIDsExistentes so the
            // importer can replace it; without it the file fails before any row is written.
            if (LoaderQuery != null && LoaderQuery.ExistByUUID(uuid))
            {
                if (!LoaderSettings.Overwrite) throw new Exception(string.Format("El UUID {0} ya existe.", uuid));
                dtUUIDsExistentes.Rows.Add(LoaderQuery.GetIdByUUID(uuid), uuid);
            }
            // Source must match origen exactly, while TypeCFDI is compared ignoring case; a null
            // list or no match yields 0.
            int agrupacion = LoaderSettings.Aroupings?.FirstOrDefault(a => a.Source == origen && string.Equals(a.TypeCFDI, tipo, StringComparison.OrdinalIgnoreCase))?.Id ?? 0;
            // Falls back to the database only when the constructor received a connection string.
            if (agrupacion == 0 && Querys != null)
                agrupacion = Querys.GetAgrupacionSinClasificar(origen, tipo).Id;
            if (agrupacion == 0)
                throw new Exception(string.Format("No pude encontrar la agrupación 'Sin Clasificar' del Origen [{0}] del TipoComprobante [{1}]. Darla de alta en la configuracion de agrupaciones.", origen, tipo));
            // An unparsable FechaTimbrado throws here, and Load records the file as failed.
            DateTime timbrado = DateTime.Parse(tfd.GetAttribute("FechaTimbrado"));
            // Only the exact text "Fecha de Timbrado" selects the stamp date; any other value,
            // null included, uses the invoice date.
            DateTime fecha = LoaderSettings.TipoFecha == "Fecha de Timbrado" ? timbrado : cfdi.Fecha;
            // Rejects default or bogus dates; for example DateTime.MinValue has year 1.
            if (fecha.Year < 2009)
                throw new Exception(string.Format("La \"{0} : {1}\" del comprobante {2} es invalida.", LoaderSettings.TipoFecha, fecha, uuid));

            double iva = (double)(cfdi.Impuestos?.TotalImpuestosTrasladados ?? 0m);
            // idOrigen starts at 0, so InsertGenericDOC sets it to the new document's own number,
            // and that number is later passed to the payment loader.
            int idgMaestra = 0, idOrigen = 0;
            InsertGenericDOC(ref idgMaestra, ref idOrigen, uuid, uuid, false, (double)cfdi.SubTotal, iva, (double)cfdi.Total,
                cfdi.Serie, cfdi.Folio, false, DateTime.MinValue, 0m, cfdi.Version, cfdi.Emisor.Rfc, cfdi.Receptor?.Rfc);
            // Numbers are 1-based and match row positions, so document 5 sits at index 4.
            DataRow m = data.Tables["gMaestra"].Rows[idgMaestra - 1];
            m["TipoComprobante"] = tipo; m["Origen"] = origen; m["AgrupacionId"] = agrupacion;
            m["RazonSocialEmisor"] = cfdi.Emisor.Nombre; m["RazonSocialReceptor"] = cfdi.Receptor?.Nombre;
            m["Xml"] = xml; m["Mes"] = Meses[fecha.Month - 1]; m["Anio"] = fecha.Year;
            // A TipoCambio of 0, which means the attribute was absent, is stored as 1.
            m["Moneda"] = cfdi.Moneda; m["TipoCambio"] = cfdi.TipoCambio == 0 ? 1 : (double)cfdi.TipoCambio;
            m["FormaDePago"] = cfdi.FormaPago; m["MetodoDePago"] = cfdi.MetodoPago; m["LugarExpedicion"] = cfdi.LugarExpedicion;
            m["FechaTimbrado"] = timbrado; m["FechaFacturacion"] = cfdi.Fecha; m["Descuento"] = (double)cfdi.Descuento;
            m["RfcProvCertif"] = tfd.GetAttribute("RfcProvCertif");
            // Received documents (ValidaNET) start as not validated; issued ones are marked valid.
            m["IsValid"] = origen == TypesEnums.OrigenDatos.ValidaNET ? 0 : 1;
            m["Informacion"] = origen == TypesEnums.OrigenDatos.ValidaNET ? "No se ha validado el documento." : "Documento valido.";

            DataTable enc = data.Tables["gComprobanteENC"];
            // Header number from the header table's own count; the detail rows below point CVE_ENC
            // and NUM_DOC at it.
            int idEnc = enc.Rows.Count + 1;
            DataRow e = NewRow(enc, idEnc);
            e["IdgMaestra"] = idgMaestra; e["UUID"] = uuid; e["Serie"] = cfdi.Serie; e["Folio"] = cfdi.Folio;
            e["EmisorRFC"] = cfdi.Emisor.Rfc; e["EmisorRazonSocial"] = cfdi.Emisor.Nombre; e["RegimenFiscal"] = cfdi.Emisor.RegimenFiscal;
            e["ReceptorRFC"] = cfdi.Receptor?.Rfc; e["ReceptorRazonSocial"] = cfdi.Receptor?.Nombre; e["ReceptorUsoCFDI"] = cfdi.Receptor?.UsoCFDI;
            e["DomicilioFiscalReceptor"] = cfdi.Receptor?.DomicilioFiscalReceptor; e["RegimenFiscalReceptor"] = cfdi.Receptor?.RegimenFiscalReceptor;
            e["FormaDePago"] = cfdi.FormaPago; e["Descuento"] = cfdi.Descuento.ToString(); e["FechaTimbrado"] = timbrado;
            e["Subtotal"] = (double)cfdi.SubTotal; e["Iva"] = iva; e["Total"] = (double)cfdi.Total; e["Anio"] = fecha.Year;
            enc.Rows.Add(e);

            // The voucher's transferred and withheld taxes, linked to its gMaestra document.
            DataTable traslados = data.Tables["ImpuestosTraslados"];
            // A missing Impuestos or list becomes an empty array, so no rows are added; each tax
            // row is numbered within its own table and linked to the document through
            // IdComprobante.
            foreach (ComprobanteImpuestosTraslado t in cfdi.Impuestos?.Traslados ?? new ComprobanteImpuestosTraslado[0])
            {
                DataRow r = NewRow(traslados, traslados.Rows.Count + 1);
                r["IdComprobante"] = idgMaestra; r["impuesto"] = t.Impuesto; r["Clave_Impuesto"] = t.Impuesto; r["tipoFactor"] = t.TipoFactor;
                r["Tipo Factor"] = t.TipoFactor; r["tasa"] = (double)t.TasaOCuota; r["importe"] = (double)t.Importe; r["Base"] = (double)t.Base;
                traslados.Rows.Add(r);
            }
            DataTable retenciones = data.Tables["ImpuestosRetenciones"];
            foreach (ComprobanteImpuestosRetencion t in cfdi.Impuestos?.Retenciones ?? new ComprobanteImpuestosRetencion[0])
            {
                DataRow r = NewRow(retenciones, retenciones.Rows.Count + 1);
                r["IdComprobante"] = idgMaestra; r["impuesto"] = t.Impuesto; r["Clave_Impuesto"] = t.Impuesto; r["importe"] = (double)t.Importe;
                retenciones.Rows.Add(r);
            }

            DataTable det = data.Tables["gComprobanteDET"];
            foreach (ComprobanteConcepto c in cfdi.Conceptos ?? new ComprobanteConcepto[0])
            {
                // Built directly rather than through NewRow, so only the audit columns set here
                // are filled; idDet runs across all documents in the table.
                DataRow d = det.NewRow();
                d["idDet"] = det.Rows.Count + 1; d["CVE_ENC"] = idEnc; d["NUM_DOC"] = idEnc; d["FHA_ALTA"] = DateTime.Now;
                d["USUARIO"] = LoaderSettings.User; d["CONT_ENC"] = 1;
                d["Descripcion"] = c.Descripcion; d["noIdentificacion"] = c.NoIdentificacion; d["unidad"] = c.Unidad;
                d["ClaveProducto"] = c.NoIdentificacion; d["ClaveProdServ"] = c.ClaveProdServ; d["ClaveUnidad"] = c.ClaveUnidad;
                d["Cantidad"] = (double)c.Cantidad; d["valorUnitario"] = (double)c.ValorUnitario; d["Importe"] = (double)c.Importe;
                d["DescuentoConcepto"] = (double)c.Descuento; d["ObjetoImp"] = c.ObjetoImp; d["ClaveGuidDet"] = Guid.NewGuid().ToString();
                det.Rows.Add(d);
                // Products are added only for documents the company issued other than payroll,
                // keyed by NoIdentificacion, or ClaveProdServ when that is null; every concept
                // adds a row, even when its key repeats.
                if (LoaderSettings.Products && origen == TypesEnums.OrigenDatos.Facturak)
                    AddAditional("eProduct", "Clave", new Dictionary<string, object> { { "Clave", c.NoIdentificacion ?? c.ClaveProdServ }, { "Descripcion", c.Descripcion }, { "CodigoProducto", c.ClaveProdServ }, { "Medida", c.Unidad } });
            }

            // Payment vouchers also get their payment-complement rows, linked to this document and
            // its origin number.
            if (cfdi.TipoDeComprobante == c_TipoDeComprobante.P)
                Load_ComplementosPagos40(cfdi, idgMaestra, idOrigen);
            // Issued documents feed the client catalog from the receiver; received documents feed
            // the supplier catalog from the emitter, using LugarExpedicion as the postal code.
            if (LoaderSettings.Clients && origen == TypesEnums.OrigenDatos.Facturak && cfdi.Receptor != null)
                AddAditional("eClient", "RFC", Party(cfdi.Receptor.Rfc, cfdi.Receptor.Nombre, cfdi.Receptor.DomicilioFiscalReceptor, cfdi.Receptor.RegimenFiscalReceptor));
            if (LoaderSettings.Suppliers && origen == TypesEnums.OrigenDatos.ValidaNET)
                AddAditional("eSupplier", "RFC", Party(cfdi.Emisor.Rfc, cfdi.Emisor.Nombre, cfdi.LugarExpedicion, cfdi.Emisor.RegimenFiscal));
            return idgMaestra;
        }

        /// <summary>
        /// Builds a client or supplier row in which the RFC fills both Clave and RFC, the name
        /// fills both RazonSocial and NombreComercial, and IsActive is true.
        /// </summary>
        private static Dictionary<string, object> Party(string rfc, string nombre, string cp, string regimen)
        {
            return new Dictionary<string, object> { { "Clave", rfc }, { "RFC", rfc }, { "RazonSocial", nombre }, { "NombreComercial", nombre }, { "CodigoPostal", cp }, { "RegimenFiscalReceptor", regimen }, { "IsActive", true } };
        }

        /// <summary>Adds a catalog row and registers its book in AditionalBooksMaster once.</summary>
        private void AddAditional(string book, string fieldsKey, Dictionary<string, object> values)
        {
            DataRow row = dsAditionals.Tables[book].NewRow();
            // Null values become DBNull.Value because DataRow columns do not accept null.
            foreach (var v in values) row[v.Key] = v.Value ?? DBNull.Value;
            dsAditionals.Tables[book].Rows.Add(row);
            DataTable master = dsAditionals.Tables["AditionalBooksMaster"];
            // Find searches the table's primary key, so each book is registered once, with a
            // "#Tmp" table name, its key field and the Overwrite value in effect at that moment.
            if (master.Rows.Find(book) == null)
                master.Rows.Add(book, "#Tmp" + book, "", fieldsKey, LoaderSettings.Overwrite);
        }

        /// <summary>
        /// Fills the shared audit columns; the same number n is written to both CVE_ENC and
        /// NUM_DOC.
        /// </summary>
        private DataRow NewRow(DataTable table, int n)
        {
            DataRow row = table.NewRow();
            row["CVE_ENC"] = n; row["CVE_BLOQ"] = DBNull.Value; row["NUM_DOC"] = n; row["FHA_ALTA"] = DateTime.Now;
            row["USUARIO"] = LoaderSettings.User; row["NUMDOCPADRE"] = 0; row["BLQPADRE"] = 0; row["CONT_ENC"] = 1;
            return row;
        }

        /// <summary>
        /// Adds a gMaestra document numbered after the last one and returns its number in
        /// IdgMaestra. When IdOrigenAlta names an earlier row the new one starts as its copy (a
        /// payment of that invoice), and empty texts keep the copied values; when it is 0 it
        /// becomes the new number.
        /// </summary>
        private void InsertGenericDOC(ref int IdgMaestra, ref int IdOrigenAlta, string UUIDOrigen, string UUID, bool Cancelado,
            double Subtotal, double Iva, double Total, string Serie, string Folio, bool EsPago, DateTime FechaPago,
            decimal MontoPago, string Version, string RFCEmisor, string RFCReceptor)
        {
            DataTable table = data.Tables["gMaestra"];
            int n = table.Rows.Count + 1;
            DataRow row = NewRow(table, n);
            // Copies only from an existing earlier row; for example, with n = 5 and IdOrigenAlta =
            // 2, row index 1 is the source.
            if (IdOrigenAlta > 0 && IdOrigenAlta < n)
            {
                DataRow origen = table.Rows[IdOrigenAlta - 1];
                foreach (DataColumn c in table.Columns)
                    if (row[c] == DBNull.Value) row[c] = origen[c];
                row["Observaciones1"] = UUIDOrigen;
            }
            row["UUID"] = UUID; row["Cancelado"] = Cancelado ? 1 : 0; row["Version"] = Version;
            row["Subtotal"] = Subtotal; row["Iva"] = Iva; row["Total"] = Total;
            // An empty Serie, Folio or RFC keeps the value copied from the origin row, or leaves
            // the column empty.
            if (!string.IsNullOrEmpty(Serie)) row["Serie"] = Serie;
            if (!string.IsNullOrEmpty(Folio)) row["Folio"] = Folio;
            if (!string.IsNullOrEmpty(RFCEmisor)) row["RFCEmisor"] = RFCEmisor;
            if (!string.IsNullOrEmpty(RFCReceptor)) row["RFCReceptor"] = RFCReceptor;
            // Payment date and amount are written only for payment rows.
            if (EsPago) { row["FechaPago"] = FechaPago; row["MontoPago"] = (double)MontoPago; }
            table.Rows.Add(row);
            IdgMaestra = n;
            // A caller that passed 0 gets back the new number as its origin, which later payment
            // rows use as IdOrigenAlta.
            if (IdOrigenAlta == 0) IdOrigenAlta = n;
        }
    }
}
