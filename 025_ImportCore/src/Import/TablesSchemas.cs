/*
 * Defines the column layouts of the import data as ADO.NET DataTables and groups them into two
 * DataSets: StructureGenericDataset adds thirty-two tables and StructureAditionalsDataset adds
 * seven. Each static factory builds a new, empty table with a fixed, ordered list of typed
 * columns, so no table is ever shared between two datasets. Most generic tables begin with the
 * same eleven columns, CVE_ENC through CONT_ENC, while gComprobanteDET and ValesDeDespensaDET use
 * a nine-column variant. The six tables built with Columns.Add are the only ones with a primary
 * key, and the key is always column 0. The nested Name and NameAditionals constants repeat each
 * table's name so a table can be fetched from a built DataSet by name, and no relations or
 * computed columns are defined anywhere.
 */
using System;
using System.Data;

namespace ImportCore.Import
{
    /// <summary>
    /// Holds only static factories and nested constant classes, so there is nothing to construct
    /// and no instance state. Every call returns newly built objects, which means two calls never
    /// hand back the same table and filling one result never affects another.
    /// </summary>
    public class TablesSchemas
    {
        /// <summary>
        /// Names of the thirty-two tables added by StructureGenericDataset, one constant per table.
        /// Each value is the exact string a factory passes to its DataTable constructor, so
        /// dataset.Tables[TablesSchemas.Name.Divisas] finds the table built by Divisas(). The
        /// DataSet's name indexer returns null when no table has the name, so changing a constant
        /// without changing the factory's table name, or the reverse, turns such a lookup into
        /// null.
        /// </summary>
        public class Name
        {
            /// <summary>
            /// Matches the table built by gMaestra(), which the generic dataset adds first, so this
            /// table is also Tables[0].
            /// </summary>
            public const string gMaestra = "gMaestra";
            public const string gComprobanteENC = "gComprobanteENC";
            public const string gComprobanteDET = "gComprobanteDET";
            public const string ImpuestosTraslados = "ImpuestosTraslados";
            public const string ImpuestosRetenciones = "ImpuestosRetenciones";
            public const string ComplementosPagosPago = "ComplementosPagosPago";
            public const string ComplementosPagosTotales = "ComplementosPagosTotales";
            /// <summary>
            /// The factory for this name is ComplementosPagosPagoTotales(); the method name and the
            /// table name differ, and lookups must use this table name.
            /// </summary>
            public const string ComplementosPagosDoctoRelacionado = "ComplementosPagosDoctoRelacionado";
            public const string ComplementosPagosImpuestos = "ComplementosPagosImpuestos";
            public const string ComplementosPagosTraslado = "ComplementosPagosTraslado";
            public const string ComplementosPagosRetencion = "ComplementosPagosRetencion";
            public const string gBitacora = "gBitacora";
            public const string gRecibos = "gRecibos";
            public const string ComercioExterior = "ComercioExterior";
            public const string ComercioExteriorMercancia = "ComercioExteriorMercancia";
            public const string MercanciaDescripcionEspecifica = "MercanciaDescripcionEspecifica";
            public const string ImpuestoProducto = "ImpuestoProducto";
            public const string AddendaNumOrden = "AddendaNumOrden";
            public const string ValesDeDespensaENC = "ValesDeDespensaENC";
            public const string ValesDeDespensaDET = "ValesDeDespensaDET";
            public const string EstadoDeCuentaCombustible = "EstadoDeCuentaCombustible";
            public const string ConceptoEstadoDeCuentaCombustible = "ConceptoEstadoDeCuentaCombustible";
            public const string TrasladoEstadoDeCuentaCombustible = "TrasladoEstadoDeCuentaCombustible";
            public const string ACuentaTerceros = "ACuentaTerceros";
            public const string TipoRelacionCFDI = "TipoRelacionCFDI";
            public const string UUIDRelacionadoCFDI = "UUIDRelacionadoCFDI";
            /// <summary>
            /// Built by FailImport(), whose method name differs from this table name; the table is
            /// keyed on its CVE_ENC column.
            /// </summary>
            public const string FailImportXml = "FailImportXml";
            /// <summary>
            /// Built by ResumenImport(); the table name is ResumeImport, spelled without the n in
            /// the method name, and lookups must use this spelling.
            /// </summary>
            public const string ResumeImport = "ResumeImport";
            /// <summary>
            /// Built by ImpuestoLocales(). This table and the two below it are the only ones here
            /// that declare IdgMaestra as long; gComprobanteENC and gBitacora declare a column of
            /// that name as double.
            /// </summary>
            public const string ImpuestosLocales = "ImpuestosLocales";
            public const string ImpuestosTrasladosLocales = "ImpuestosTrasladosLocales";
            public const string ImpuestosRetencionesLocales = "ImpuestosRetencionesLocales";
            /// <summary>
            /// Built by Divisas(), the last table added to the generic dataset, so it is
            /// Tables[31].
            /// </summary>
            public const string Divisas = "Divisas";
        }
        /// <summary>
        /// Names of the seven tables added by StructureAditionalsDataset. As with Name, each value
        /// must equal the table name its factory sets, or a lookup by the constant returns null.
        /// </summary>
        public class NameAditionals
        {
            public const string eClient = "eClient";
            public const string eSupplier = "eSupplier";
            public const string eEmployee = "eEmployee";
            public const string eProduct = "eProduct";
            public const string eProductSupplier = "eProductSupplier";
            /// <summary>
            /// The value matches the name eProductEmployee() gives its table, eProductTrabajador,
            /// not the constant's own name; a lookup with this constant succeeds, while a lookup by
            /// the text eProductEmployee returns null.
            /// </summary>
            public const string eProductEmployee = "eProductTrabajador";
            /// <summary>
            /// Names the table from AditionalBooksMaster(), the only table in the additional
            /// dataset that has a primary key.
            /// </summary>
            public const string AditionalBooksMaster = "AditionalBooksMaster";
        }

        /// <summary>
        /// Builds one DataSet holding an empty table for every import layout, in the order listed.
        /// All tables are created by the factories at this moment, so each call returns an
        /// independent dataset that can be filled and cleared without touching any other. No
        /// DataRelation or constraint is added between tables, so rows in different tables are tied
        /// together only by the values a caller writes into columns such as CVE_ENC, IdgMaestra or
        /// OperacionId.
        /// </summary>
        public static DataSet StructureGenericDataset()
        {
            // A factory that throws already wraps its own message, so the text nests: a failure
            // inside gMaestra() surfaces as InicializateDataSet33: CLS_SchemaTables.gMaestra:
            // followed by the original message. Adding two tables with the same name to one
            // DataSet also throws a DuplicateNameException, which would be wrapped the same way.
            try
            {
                // The collection initializer calls Tables.Add once per entry, so each table's
                // index equals its place in this list: Tables[0] is gMaestra, Tables[6] is the
                // table named ComplementosPagosTotales and Tables[31] is Divisas. Code that reads
                // tables by index depends on this order. The order differs from the order of the
                // constants in Name, because the three EstadoDeCuenta tables come before the two
                // ValesDeDespensa tables here.
                return new DataSet
                {
                    Tables =
                    {
                        gMaestra(),
                        gComprobanteENC(),
                        gComprobanteDET(),
                        ImpuestosTraslados(),
                        ImpuestosRetenciones(),
                        ComplementosPagosPago(),
                        ComplementosPagosPagoTotales(),
                        ComplementosPagosDoctoRelacionado(),
                        ComplementosPagosImpuestos(),
                        ComplementosPagosTraslado(),
                        ComplementosPagosRetencion(),
                        gBitacora(),
                        gRecibos(),
                        ComercioExterior(),
                        ComercioExteriorMercancia(),
                        MercanciaDescripcionEspecifica(),
                        ImpuestoProducto(),
                        AddendaNumOrden(),
                        EstadoDeCuentaCombustible(),
                        ConceptoEstadoDeCuentaCombustible(),
                        TrasladoEstadoDeCuentaCombustible(),
                        ValesDeDespensaENC(),
                        ValesDeDespensaDET(),
                        ACuentaTerceros(),
                        TipoRelacionCFDI(),
                        UUIDRelacionadoCFDI(),
                        FailImport(),
                        ResumenImport(),
                        ImpuestoLocales(),
                        ImpuestoTrasladosLocales(),
                        ImpuestoRetencionesLocales(),
                        Divisas()
                    }
                };
            }
            catch (Exception exception)
            {
                // The replacement exception keeps only the message text. The caught exception is
                // not attached as an inner exception, so its type and stack trace do not reach the
                // caller, who always sees a plain Exception.
                throw new Exception("InicializateDataSet33: " + exception.Message);
            }
        }
        /// <summary>
        /// Builds the second, smaller DataSet of seven tables. None of these tables carries the
        /// CVE_ENC header columns; each table starts with Book, Clave or RFC instead. Each call
        /// creates new tables, so the result can be filled independently of any other dataset.
        /// </summary>
        public static DataSet StructureAditionalsDataset()
        {
            // A failure in one factory is wrapped twice, for example StructureAditionalsDataset:
            // CLS_SchemaTables.eClient: followed by the original message.
            try
            {
                // Tables[0] is AditionalBooksMaster and Tables[6] is the table named
                // eProductTrabajador, following the order of this initializer. The three product
                // tables share one column layout, but a DataSet needs distinct table names, which
                // their factories provide.
                DataSet dataset = new DataSet
                {
                    Tables =
                    {
                        AditionalBooksMaster(),
                        eClient(),
                        eSupplier(),
                        eEmployee(),
                        eProduct(),
                        eProductSupplier(),
                        eProductEmployee()
                    }
                };

                // All seven tables come back with zero rows; filling them is left to callers.
                return dataset;
            }
            catch (Exception exception)
            {
                throw new Exception("StructureAditionalsDataset: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of ACuentaTerceros: the eleven shared columns, then gMaestraID as a double and
        /// the string columns NombreACuentaTerceros, RfcACuentaTerceros,
        /// RegimenFiscalACuentaTerceros and DomicilioFiscalACuentaTerceros. The link column is
        /// spelled gMaestraID here, while gComprobanteENC and gBitacora use IdgMaestra, so code
        /// that copies the value between tables has to map one name to the other.
        /// </summary>
        public static DataTable ACuentaTerceros()
        {
            try
            {
                // Every DataColumn in this file keeps the default AllowDBNull of true and sets no
                // DefaultValue. A new row therefore holds DBNull.Value in each cell until it is
                // assigned, and casting an unset cell, such as (double)row["gMaestraID"], throws
                // InvalidCastException.
                var dataTable = new DataTable("ACuentaTerceros")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "gMaestraID", DataType = typeof (double)},
                        new DataColumn {ColumnName = "NombreACuentaTerceros", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RfcACuentaTerceros", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegimenFiscalACuentaTerceros", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DomicilioFiscalACuentaTerceros", DataType = typeof (string)},
                    }
                };

                // Returns the table with its sixteen columns and no rows. No primary key is set,
                // so duplicate rows are accepted, and Rows.Find throws MissingPrimaryKeyException
                // on this table.
                return dataTable;
            }
            catch (Exception e)
            {
                // The prefix names the factory that failed; only the message of the original
                // exception is carried over.
                throw new Exception("CLS_SchemaTables.ACuentaTerceros: " + e.Message);
            }
        }
        /// <summary>
        /// Layout of TipoRelacionCFDI: the shared header plus Tipo and UUIDMaestra as strings and
        /// IdOperacion as a decimal. UUIDRelacionadoCFDI repeats UUIDMaestra and IdOperacion with
        /// the same types, so values can be copied between the two tables without any type
        /// conversion.
        /// </summary>
        public static DataTable TipoRelacionCFDI()
        {
            try
            {
                // Column positions run from CVE_ENC at index 0 to CONT_ENC at index 10, then Tipo
                // at 11, UUIDMaestra at 12 and IdOperacion at 13; ItemArray and index-based reads
                // follow this order.
                var dataTable = new DataTable("TipoRelacionCFDI")
                {
                    Columns =
                    {

                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Tipo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUIDMaestra", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdOperacion", DataType = typeof (decimal)}

                    }
                };

                // Returns an empty table without a primary key, so several rows may carry the same
                // UUIDMaestra or IdOperacion.
                return dataTable;
            }
            catch (Exception e)
            {
                throw new Exception("CLS_SchemaTables.TipoRelacionCFDI: " + e.Message);
            }
        }

        /// <summary>
        /// Layout of UUIDRelacionadoCFDI: the shared header, then IdTipo and IdOperacion as
        /// decimals and TipoRelacion, UUIDMaestra and UUIDRelacionado as strings. An int or long
        /// assigned to IdTipo is converted to decimal on assignment, and a value the column cannot
        /// convert makes the row setter throw an ArgumentException.
        /// </summary>
        public static DataTable UUIDRelacionadoCFDI()
        {
            try
            {
                // Index 11 is IdTipo, 12 TipoRelacion, 13 UUIDMaestra, 14 IdOperacion and 15
                // UUIDRelacionado. In TipoRelacionCFDI the same UUIDMaestra sits at index 12, so
                // positional copies between the two tables would land in the wrong columns, while
                // copies by name line up.
                var dataTable = new DataTable("UUIDRelacionadoCFDI")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdTipo", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TipoRelacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUIDMaestra", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdOperacion", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "UUIDRelacionado", DataType = typeof (string)}
                    }
                };

                // The table has no key, so one UUIDMaestra can appear on many rows, one per
                // related UUID.
                return dataTable;
            }
            catch (Exception e)
            {
                throw new Exception("CLS_SchemaTables.UUIDRelacionadoCFDI: " + e.Message);
            }
        }

        /// <summary>
        /// gMaestra is the widest generic table, with sixty-four columns: the eleven shared ones,
        /// twenty-nine strings, six DateTime columns, the bool PolizaGenerada, fourteen doubles,
        /// the decimal Sucursal, and finally the strings RfcProvCertif and Leyenda. The Xml column
        /// is a string whose MaxLength stays at the default of -1, so text of any length fits.
        /// </summary>
        public static DataTable gMaestra()
        {
            try
            {
                // Some columns are not typed the way their names might suggest. FechaIni and
                // FechaActualizacion are strings, not DateTime, and Cancelado, IsValid and
                // CanceladoContabilizado are doubles, not bool, so they are read back as double
                // values. Descuento is a double here but a string in gComprobanteENC.
                var dataTable = new DataTable("gMaestra")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "TipoComprobante", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Folio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Origen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocialEmisor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocialReceptor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFCEmisor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFCReceptor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Serie", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Xml", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Mes", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Moneda", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Informacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveNomina", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoNomina", DataType = typeof (string)},
                        new DataColumn {ColumnName = "PeriodicidadPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "AcuseCancelado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Version", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FormaDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MetodoDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Estatus", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaIni", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaActualizacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "LugarExpedicion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones1", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones3", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones4", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones5", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaTimbrado", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaPago", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaGeneracionPoliza", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaFacturacion", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaCancelacion", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaCambioEstatus", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "PolizaGenerada", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "AgrupacionId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IdPDF", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Iva", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Subtotal", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Total", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Anio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Cancelado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TipoCambio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IsValid", DataType = typeof (double)},
                        new DataColumn {ColumnName = "CanceladoContabilizado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Descuento", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ISHPorcentaje", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ISHImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "MontoPago", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Sucursal", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "RfcProvCertif", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Leyenda", DataType = typeof (string)}
                    }
                };

                // The returned table has no primary key, so duplicate UUID or CVE_ENC values among
                // its rows are not rejected.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.gMaestra: " + exception.Message);
            }
        }
        
        /// <summary>
        /// Layout of gComprobanteENC: the shared header followed mostly by strings, for the issuer
        /// and receiver address parts, certificate and seal text, UUID and relation fields.
        /// Descuento is a string here but a double in gMaestra, so a value moved between the two
        /// tables passes through a string-to-number conversion in one direction and back to text in
        /// the other.
        /// </summary>
        public static DataTable gComprobanteENC()
        {
            try
            {
                // FechaTimbrado is the only DateTime column. IdgMaestra, Iva, Subtotal, Total and
                // Anio are doubles, and Periodicidad and Meses are strings. CVE_ENC is at index 0
                // and CONT_ENC at index 10, as in every table that uses the eleven-column header.
                var dataTable = new DataTable("gComprobanteENC")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CantidadConLetra", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CondicionesDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descuento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCalle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorColonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorEstado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorMunicipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorNoExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorPais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorRazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorRFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Folio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FormaDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoCertificado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorCalle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorCodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorColonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorEstado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorMunicipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorNoExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorPais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorRazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorRFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "SelloCFD", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Sello", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Serie", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Confirmacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoRelacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CfdiRelacionadoUUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorResidenciafiscal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorNumRegIdTrib", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorUsoCFDI", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaTimbrado", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "IdgMaestra", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Iva", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Subtotal", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Total", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Periodicidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Meses", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Anio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "EmisorFacAtrAdquirente", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Exportacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DomicilioFiscalReceptor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegimenFiscalReceptor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegimenFiscal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoCertificadoCFDI", DataType = typeof (string)}
                    }
                };

                // Returns an empty fifty-nine-column table with no key.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.gComprobanteENC: " + exception.Message);
            }
        }
        
        /// <summary>
        /// gComprobanteDET uses a different nine-column header: idDet comes first, CVE_ENC moves to
        /// index 2 behind CVE_BLOQ, ACTUALIZADO comes before USUARIO, and ULTIMOUSR, NUMDOCPADRE
        /// and BLQPADRE are absent. Copying header values by position from an eleven-column table
        /// would put them in the wrong columns, while copying by name lines them up for the eight
        /// names both headers share.
        /// </summary>
        public static DataTable gComprobanteDET()
        {
            try
            {
                // After the header come strings for the description, identification, unit, product
                // and tax codes, then doubles for Cantidad, Importe, valorUnitario, discount and
                // the tax bases, rates and amounts, and finally ObjetoImp, ClaveGuidDet and
                // NumeroPedimento as strings. ClaveGuidDet also appears with the same string type
                // in ImpuestoProducto, so rows of the two tables can be matched on it by value.
                var dataTable = new DataTable("gComprobanteDET")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "idDet", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Descripcion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "noIdentificacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "unidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProducto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProdServ", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveUnidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TrasladoImpuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TrasladoTipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RetencionImpuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RetencionTipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Cantidad", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (double)},
                        new DataColumn {ColumnName = "valorUnitario", DataType = typeof (double)},
                        new DataColumn {ColumnName = "DescuentoConcepto", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TrasladoBase", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TrasladoTasaoCuota", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TrasladoImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IvaTraslado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IEPSTraslado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "RetencionBase", DataType = typeof (double)},
                        new DataColumn {ColumnName = "RetencionTasaoCuota", DataType = typeof (double)},
                        new DataColumn {ColumnName = "RetencionImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ObjetoImp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveGuidDet", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumeroPedimento", DataType = typeof (string)}
                    }
                };

                // Returns an empty detail table; its idDet column is not a key, so idDet values
                // are not checked for uniqueness.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.gComprobanteDET: " + exception.Message);
            }
        }
        
        /// <summary>
        /// ImpuestosTraslados stores its numeric tax values as doubles: IdComprobante, tasa,
        /// importe and Base. A double cannot hold most decimal fractions exactly; for example, 0.1
        /// plus 0.2 gives 0.30000000000000004, so comparisons on tasa or importe need a tolerance,
        /// unlike the decimal columns of the payment totals table.
        /// </summary>
        public static DataTable ImpuestosTraslados()
        {
            try
            {
                // The table has both tipoFactor and a separate column named Tipo Factor, with a
                // space. They are two distinct columns, and code must use the exact name of the
                // one it means. Clave_Impuesto is a string column alongside the lower-case
                // impuesto.
                var dataTable = new DataTable("ImpuestosTraslados")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "tipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdComprobante", DataType = typeof (double)},
                        new DataColumn {ColumnName = "tasa", DataType = typeof (double)},
                        new DataColumn {ColumnName = "importe", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Base", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Clave_Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Tipo Factor", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ImpuestosTraslados: " + exception.Message);
            }
        }

        /// <summary>
        /// ImpuestosRetenciones uses different types from ImpuestosTraslados: TasaOCuota and Base
        /// are strings here, while the traslados table stores tasa and Base as doubles. Totalling
        /// Base therefore means parsing each value first; DataTable.Compute rejects Sum over a
        /// string column.
        /// </summary>
        public static DataTable ImpuestosRetenciones()
        {
            try
            {
                // Columns 11 to 17 are impuesto, IdComprobante, importe, Clave_Impuesto,
                // TipoFactor, TasaOCuota and Base; IdComprobante and importe are the only doubles
                // after the header.
                var dataTable = new DataTable("ImpuestosRetenciones")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdComprobante", DataType = typeof (double)},
                        new DataColumn {ColumnName = "importe", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Clave_Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TasaOCuota", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Base", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ImpuestosRetenciones: " + exception.Message);
            }
        }

        /// <summary>
        /// Builds the table named ComplementosPagosTotales under a longer method name. Every column
        /// after the header is decimal, including OperacionId, which the other payment tables
        /// declare as double, so matching rows across them compares a decimal with a double.
        /// </summary>
        public static DataTable ComplementosPagosPagoTotales()
        {
            try
            {
                // The totals are split by column name into the IVA16, IVA8 and IVA0 pairs of base
                // and tax, plus TotalTrasladosBaseIVAExento, which has no tax partner, and
                // MontoTotalPagos. Decimal storage keeps amounts such as 1160.00 and 160.00 exact,
                // so sums over these columns carry no binary rounding error.
                var dataTable = new DataTable("ComplementosPagosTotales")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "TotalRetencionesIVA", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalRetencionesISR", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalRetencionesIEPS", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosBaseIVA16", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosImpuestoIVA16", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosBaseIVA8", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosImpuestoIVA8", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosBaseIVA0", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosImpuestoIVA0", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TotalTrasladosBaseIVAExento", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "MontoTotalPagos", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (decimal)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosTotales: " + exception.Message);
            }
        }
        
        /// <summary>
        /// ComplementosPagosPago keeps nearly every payment field as a string, including Monto,
        /// TipoCambioP, IsGenerated, ComprobanteId and ComprobanteBookId. Only FechaPago is a
        /// DateTime and OperacionId a double, so any arithmetic on Monto needs a parse step first.
        /// </summary>
        public static DataTable ComplementosPagosPago()
        {
            try
            {
                // Positions after the header run from Version at 11 to SelloPago at 25, then RFC
                // 26, IsGenerated 27, ComprobanteId 28, ComprobanteBookId 29, FechaPago 30 and
                // OperacionId 31.
                var dataTable = new DataTable("ComplementosPagosPago")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Version", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FormaDePagoP", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MonedaP", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoCambioP", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Monto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumOperacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RfcEmisorCtaOrd", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NomBancoOrdExt", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CtaOrdenante", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RfcEmisorCtaBen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CtaBeneficiario", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoCadPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CertPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CadPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "SelloPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IsGenerated", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ComprobanteId", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ComprobanteBookId", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaPago", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)}
                    }
                };

                // Returns an empty table without a key, so several payment rows can share one
                // OperacionId.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosPago: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of ComplementosPagosDoctoRelacionado: after the header, IdDocumento, Serie,
        /// Folio, MonedaDR, TipoCambioDR, MetodoDePagoDR, NumParcialidad and the three balances
        /// ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto, all strings. Because the balances are text,
        /// a check that ImpSaldoAnt minus ImpPagado equals ImpSaldoInsoluto, for example 1000 - 400
        /// = 600, must parse all three values first.
        /// </summary>
        public static DataTable ComplementosPagosDoctoRelacionado()
        {
            try
            {
                // ObjetoImpDR is added after OperacionId, so it is the last column at index 22,
                // with OperacionId, a double, at 21.
                var dataTable = new DataTable("ComplementosPagosDoctoRelacionado")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdDocumento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Serie", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Folio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MonedaDR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoCambioDR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MetodoDePagoDR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumParcialidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ImpSaldoAnt", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ImpPagado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ImpSaldoInsoluto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ObjetoImpDR", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosDoctoRelacionado: " + exception.Message);
            }
        }

        /// <summary>
        /// ComplementosPagosImpuestos holds only two totals, TotalImpuestosRetenidos and
        /// TotalImpuestosTrasladados, both strings, plus OperacionId as a double: fourteen columns
        /// in all.
        /// </summary>
        public static DataTable ComplementosPagosImpuestos()
        {
            try
            {
                var dataTable = new DataTable("ComplementosPagosImpuestos")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "TotalImpuestosRetenidos", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TotalImpuestosTrasladados", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosImpuestos: " + exception.Message);
            }
        }
        /// <summary>
        /// ComplementosPagosTraslado mixes types within one tax line: Base is decimal while Importe
        /// and TasaOCuota are strings. Computing Importe from Base and TasaOCuota, for example 1000
        /// × 0.16 = 160, requires parsing TasaOCuota and turning the result back into text before
        /// storing it.
        /// </summary>
        public static DataTable ComplementosPagosTraslado()
        {
            try
            {
                // Positions: Impuesto 11, TipoFactor 12, TasaOCuota 13, Importe 14, Base 15,
                // Traslado 16 and OperacionId, a double, at 17.
                var dataTable = new DataTable("ComplementosPagosTraslado")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TasaOCuota", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Base", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Traslado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosTraslado: " + exception.Message);
            }
        }
        /// <summary>
        /// ComplementosPagosRetencion shares Impuesto, Importe, OperacionId, Base, TipoFactor and
        /// TasaOCuota with ComplementosPagosTraslado, with the same type for each name, but in
        /// another order, and it has Retencion where the other table has Traslado. Copies between
        /// the two tables work by name but not by position.
        /// </summary>
        public static DataTable ComplementosPagosRetencion()
        {
            try
            {
                // Index 13 is OperacionId here, while in ComplementosPagosTraslado index 13 is
                // TasaOCuota; Base is at 14 here and at 15 there.
                var dataTable = new DataTable("ComplementosPagosRetencion")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)},

                        new DataColumn {ColumnName = "Base", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TasaOCuota", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Retencion", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComplementosPagosRetencion: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of gBitacora: after the header come gUsuario, FileName, FullFileName, Origen,
        /// Message, XML and Evento as strings, then FechaImportacion and FechaDeEvento as DateTime,
        /// IdgMaestra and SolicitudId as doubles, and UUID last. The text column is named XML here
        /// but Xml in gMaestra.
        /// </summary>
        public static DataTable gBitacora()
        {
            try
            {
                // FechaImportacion and FechaDeEvento get no default value, so a row added without
                // them stores DBNull rather than the current time.
                var dataTable = new DataTable("gBitacora")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "gUsuario", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FileName", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FullFileName", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Origen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Message", DataType = typeof (string)},
                        new DataColumn {ColumnName = "XML", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Evento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaImportacion", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaDeEvento", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "IdgMaestra", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SolicitudId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)}
                    }
                };

                // Returns an empty table without a key, so repeated entries for the same UUID or
                // file are all kept.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.gBitacora: " + exception.Message);
            }
        }

        /// <summary>
        /// This is the payroll receipt table. Text fields come first, then the four DateTime
        /// payment and employment dates, then the numeric fields. All numeric fields are doubles,
        /// including the flags IsInZalrevik, IsCanceled and Procesado and the ids
        /// ComprobanteBookId, ComprobanteId and IdBitacora. IdOperation is a string, unlike the
        /// numeric operation ids in other tables.
        /// </summary>
        public static DataTable gRecibos()
        {
            // Any failure in building the table is reported with the gRecibos prefix and only the
            // original message text.
            try
            {
                // The header occupies indexes 0 to 10, and TipoNomina starts the text block at
                // index 11. Text columns such as NumEmpleado, NoControl and Antiguedad keep
                // exactly what is written, including leading zeros like 00123. TipoIncapacidad is
                // a double even though the other Tipo columns here are strings.
                var dataTable = new DataTable("gRecibos")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "TipoNomina", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCurp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Sindicalizado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveEntFed", DataType = typeof (string)},
                        new DataColumn {ColumnName = "SubRFCLabora", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoOtroPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OtroPagoClave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Version", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Series_Folios", DataType = typeof (string)},

                        new DataColumn {ColumnName = "ConceptoPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveNomina", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FormaPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CondicionesDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MetodoPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ErrorMessage", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdOperation", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Folio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoRegimen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoPercepcion_Deduccion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoMovimiento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoJornada", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoHorasExtra", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoContrato", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Sucursal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Serie", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RiesgoPuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegistroPatronal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RfcPatronOrigen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Referencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Puesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "PeriodicidadPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Pais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumSeguridadSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumEmpleado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoControl", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Municipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Moneda", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Localidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Estado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Email", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Departamento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CURP", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Concepto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Colonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CLABE", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Calle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Banco", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CuentaBancaria", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Antiguedad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OrigenRecurso", DataType = typeof (string)},

                        new DataColumn {ColumnName = "OtroPagoConcepto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FechaPago", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaInicioRelLaboral", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaInicialPago", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FechaFinalPago", DataType = typeof (DateTime)},

                        new DataColumn {ColumnName = "IsInZalrevik", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IsCanceled", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ComprobanteBookId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ComprobanteId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IdBitacora", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Procesado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Total", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TipoIncapacidad", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TipodeCambio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Subtotal", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SalarioDiarioIntegrado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SalarioBaseCotApor", DataType = typeof (double)},
                        new DataColumn {ColumnName = "NumDiasPagados", DataType = typeof (double)},
                        new DataColumn {ColumnName = "IVAImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ImportePagadoHorasExtra", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ImporteGravado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ImporteExento", DataType = typeof (double)},
                        new DataColumn {ColumnName = "HorasExtra", DataType = typeof (double)},
                        new DataColumn {ColumnName = "DiasIncapacidad", DataType = typeof (double)},
                        new DataColumn {ColumnName = "DiasHorasExtra", DataType = typeof (double)},
                        new DataColumn {ColumnName = "DescuentoIncapacidad", DataType = typeof (double)},
                        new DataColumn {ColumnName = "MontoRecursoPropio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SubPorcentajeTiempo", DataType = typeof (double)},
                        new DataColumn {ColumnName = "AccionValorMercado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "AccionPrecioAlOtorgarse", DataType = typeof (double)},
                        new DataColumn {ColumnName = "JubTotalPagado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "JubTotalParcialidad", DataType = typeof (double)},
                        new DataColumn {ColumnName = "JubMontoDiario", DataType = typeof (double)},
                        new DataColumn {ColumnName = "JubIngresoAcumulable", DataType = typeof (double)},
                        new DataColumn {ColumnName = "JubIngresoNoAcumulable", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SepTotalPagado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SepNumAniosServicio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SepUltimoSueldoMensOrd", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SepIngresoAcumulable", DataType = typeof (double)},
                        new DataColumn {ColumnName = "SepIngresoNoAcumulable", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OtroPagoImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OtroPagoSubsidioCausado", DataType = typeof (double)},
                        new DataColumn {ColumnName = "CompensacionSaldoAFavor", DataType = typeof (double)},
                        new DataColumn {ColumnName = "CompensacionAnio", DataType = typeof (double)},
                        new DataColumn {ColumnName = "CompensacionRemanenteSalFav", DataType = typeof (double)},
                        new DataColumn {ColumnName = "DeduccionImporte", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ImporteMonetario", DataType = typeof (double)}
                    }
                };

                // Returns the table empty and without a key, so the same row values can be added
                // twice.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.gRecibos: " + exception.Message);
            }
        }

        /// <summary>
        /// ComercioExterior has sixty-five columns: the header, forty-seven strings and seven
        /// doubles. The strings include three address blocks, Destinatario, Emisor and Receptor,
        /// each with the same ten parts from Calle to CodigoPostal. The Destinatario block adds
        /// NumRegIdTrib, Rfc, Curp and Nombre, and two Propietario columns come last among the
        /// strings.
        /// </summary>
        public static DataTable ComercioExterior()
        {
            try
            {
                // CertificadoOrigen is a double and NumCertificadoOrigen a string; they are
                // separate columns of different types. The block ends with the doubles
                // OperacionId, OperacionBookId and OperacionGenericId, so all three identifiers
                // are compared as floating-point values.
                var dataTable = new DataTable("ComercioExterior")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Version", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoOperacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveDePedimento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumCertificadoOrigen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumeroExportadorConfiable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Incoterm", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCurp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorCurp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorNumRegIdTrib", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioNumRegIdTrib", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioRfc", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioCurp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioNombre", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioCalle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioNumeroExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioNumeroInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioColonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioLocalidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioReferencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioMunicipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioEstado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioPais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DestinatarioCodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "MotivoTraslado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCalle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorNumeroExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorNumeroInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorColonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorLocalidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorReferencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorMunicipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorEstado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorPais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "EmisorCodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorCalle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorNumeroExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorNumeroInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorColonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorLocalidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorReferencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorMunicipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorEstado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorPais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ReceptorCodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "PropietarioNumRegIdTrib", DataType = typeof (string)},
                        new DataColumn {ColumnName = "PropietarioResidenciaFiscal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CertificadoOrigen", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Subdivision", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TipoCambioUSD", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TotalUSD", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OperacionBookId", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OperacionGenericId", DataType = typeof (double)}
                    }
                };

                // Returns an empty table without a key.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComercioExterior: " + exception.Message);
            }
        }
        /// <summary>
        /// Layout of ComercioExteriorMercancia: after the header, NoIdentificacion,
        /// FraccionArancelaria and UnidadAduana as strings, then CantidadAduana,
        /// ValorUnitarioAduana, ValorDolares and OperacionId as doubles. No column sets an
        /// Expression, so a line with CantidadAduana 10 and ValorUnitarioAduana 2.5 has its value
        /// of 25 computed and stored by the caller, if at all.
        /// </summary>
        public static DataTable ComercioExteriorMercancia()
        {
            try
            {
                var dataTable = new DataTable("ComercioExteriorMercancia")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "NoIdentificacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FraccionArancelaria", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UnidadAduana", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CantidadAduana", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ValorUnitarioAduana", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ValorDolares", DataType = typeof (double)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ComercioExteriorMercancia: " + exception.Message);
            }
        }
        /// <summary>
        /// Layout of MercanciaDescripcionEspecifica: after the header, Marca, Modelo, SubModelo and
        /// NumeroSerie as strings and OperacionId as a double, the same OperacionId type as in
        /// ComercioExterior and ComercioExteriorMercancia.
        /// </summary>
        public static DataTable MercanciaDescripcionEspecifica()
        {
            try
            {
                var dataTable = new DataTable("MercanciaDescripcionEspecifica")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Marca", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Modelo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "SubModelo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumeroSerie", DataType = typeof (string)},
                        new DataColumn {ColumnName = "OperacionId", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.MercanciaDescripcionEspecifica: " + exception.Message);
            }
        }
        /// <summary>
        /// Layout of ImpuestoProducto: after the header, IdDetalle as a decimal, Impuesto,
        /// TipoFactor and Tipo as strings, Base, Importe and TasaOCuota as doubles, and
        /// ClaveGuidDet last. IdDetalle has the same decimal type as gComprobanteDET's idDet, and
        /// ClaveGuidDet the same string type as its namesake there.
        /// </summary>
        public static DataTable ImpuestoProducto()
        {
            try
            {
                // Base, Importe and TasaOCuota are doubles, so sums carry binary rounding: two
                // Importe values of 0.1 and 0.2 add up to 0.30000000000000004, not 0.3.
                var dataTable = new DataTable("ImpuestoProducto")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdDetalle", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoFactor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Tipo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Base", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (double)},
                        new DataColumn {ColumnName = "TasaOCuota", DataType = typeof (double)},
                        new DataColumn {ColumnName = "ClaveGuidDet", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ImpuestoProducto: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of AddendaNumOrden: the header plus numOrden, with a lower-case n, and UUID, both
        /// strings; thirteen columns and no key, so an order number can repeat across rows.
        /// </summary>
        public static DataTable AddendaNumOrden()
        {
            try
            {
                var dataTable = new DataTable("AddendaNumOrden")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "numOrden", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.AddendaNumOrden: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of EstadoDeCuentaCombustible: after the header, UUID, TipoOperacion and
        /// NumeroDeCuenta as strings, and SubTotal and Total as doubles. The column is spelled
        /// SubTotal, with a capital T, while gMaestra and gComprobanteENC use Subtotal.
        /// </summary>
        public static DataTable EstadoDeCuentaCombustible()
        {
            try
            {
                var dataTable = new DataTable("EstadoDeCuentaCombustible")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoOperacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumeroDeCuenta", DataType = typeof (string)},
                        new DataColumn {ColumnName = "SubTotal", DataType = typeof (double)},
                        new DataColumn {ColumnName = "Total", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.EstadoDeCuentaCombustible: " + exception.Message);
            }
        }
        /// <summary>
        /// Layout of ConceptoEstadoDeCuentaCombustible: after the header, UUID, IdOperacion as
        /// decimal, Identificador, Fecha as DateTime, then strings, with Cantidad, ValorUnitario
        /// and Importe as decimal. Decimal keeps products exact: a Cantidad of 40.5 times a
        /// ValorUnitario of 22.10 is exactly 895.05. Adding these amounts into the double Total of
        /// EstadoDeCuentaCombustible converts them to double.
        /// </summary>
        public static DataTable ConceptoEstadoDeCuentaCombustible()
        {
            try
            {
                // UUID is at index 11 and IdOperacion at 12, and Fecha, at 14, is this table's
                // only DateTime column.
                var dataTable = new DataTable("ConceptoEstadoDeCuentaCombustible")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdOperacion", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Identificador", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Fecha", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveEstacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TAR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Cantidad", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "TipoCombustible", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoIdentificacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Unidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NombreCombustible", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FolioOperacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ValorUnitario", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (decimal)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.EstadoDeCuentaCombustible: " + exception.Message);
            }
        }
        /// <summary>
        /// Layout of TrasladoEstadoDeCuentaCombustible: after the header, IdOperacion as decimal,
        /// Impuesto as string, and TasaOCuota and Importe as decimal. In decimal, 895.05 × 0.16
        /// gives exactly 143.2080; nothing here rounds it to two places, so any rounding is left to
        /// the caller.
        /// </summary>
        public static DataTable TrasladoEstadoDeCuentaCombustible()
        {
            try
            {
                var dataTable = new DataTable("TrasladoEstadoDeCuentaCombustible")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdOperacion", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TasaOCuota", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Importe", DataType = typeof (decimal)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.EstadoDeCuentaCombustible: " + exception.Message);
            }
        }

        /// <summary>
        /// Layout of ValesDeDespensaENC: after the header, the lower-case strings tipoOperacion,
        /// registroPatronal and numeroDeCuenta, then UUID, and version and total as doubles. Most
        /// other tables keep Version as a string, but here a version of 1.0 is stored as the double
        /// 1 and reads back as 1 without the fraction.
        /// </summary>
        public static DataTable ValesDeDespensaENC()
        {
            try
            {
                var dataTable = new DataTable("ValesDeDespensaENC")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ULTIMOUSR", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "NUMDOCPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "BLQPADRE", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "tipoOperacion", DataType = typeof (string)},
                        new DataColumn {ColumnName = "registroPatronal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "numeroDeCuenta", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "version", DataType = typeof (double)},
                        new DataColumn {ColumnName = "total", DataType = typeof (double)}
                    }
                };

                // Returns an empty table without a key.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ValesDeDespensaENC: " + exception.Message);
            }
        }

        /// <summary>
        /// ValesDeDespensaDET uses the same nine-column header as gComprobanteDET: idDet, CVE_BLOQ,
        /// CVE_ENC, NUM_DOC, FHA_ALTA, FHA_CAMBIO, ACTUALIZADO, USUARIO, CONT_ENC. After it come
        /// identificador, rfc, curp, nombre and numSeguridadSocial as strings, fecha as DateTime
        /// and importe as double. CVE_ENC is therefore at index 2, not 0.
        /// </summary>
        public static DataTable ValesDeDespensaDET()
        {
            try
            {
                var dataTable = new DataTable("ValesDeDespensaDET")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "idDet", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_BLOQ", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CVE_ENC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "FHA_ALTA", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "FHA_CAMBIO", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "ACTUALIZADO", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "USUARIO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CONT_ENC", DataType = typeof (int)},
                        new DataColumn {ColumnName = "identificador", DataType = typeof (string)},
                        new DataColumn {ColumnName = "rfc", DataType = typeof (string)},
                        new DataColumn {ColumnName = "curp", DataType = typeof (string)},
                        new DataColumn {ColumnName = "nombre", DataType = typeof (string)},
                        new DataColumn {ColumnName = "numSeguridadSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "fecha", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "importe", DataType = typeof (double)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ValesDeDespensaDET: " + exception.Message);
            }
        }
        /// <summary>
        /// eClient has no shared header, and Clave is column 0. IdPais, IdEstado, ParentId,
        /// RFCType, CoreBusinessId, ExecutiveId, MarketSegmentId, StatusId, DiasCredito and
        /// ValidaCtaContable are int, and IsActive is the only bool. Every other column is a
        /// string, including CodigoPostal, which therefore keeps leading zeros.
        /// </summary>
        public static DataTable eClient()
        {
            try
            {
                // An int column holds whole numbers up to 2,147,483,647. A DiasCredito of 30 is
                // stored as the int 30, while a value the column cannot convert to int makes the
                // row setter throw an ArgumentException.
                var dataTable = new DataTable("eClient")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NombreComercial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Calle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Referencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Colonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Localidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Municipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Estado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Pais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Telefono", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Telefono2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Fax", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Web", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Observaciones", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdPais", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdEstado", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ParentId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IsActive", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "RFCType", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CoreBusinessId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "ExecutiveId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "MarketSegmentId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Email", DataType = typeof (string)},
                        new DataColumn {ColumnName = "StatusId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "RefCliente", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DiasCredito", DataType = typeof (int)},
                        new DataColumn {ColumnName = "DescDepartamento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Departamento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "DescCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveCliente", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProveedor", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContableExtra", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "CveDeptoContableExtra",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "cxpFormaPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CtaDestSAT", DataType = typeof (string)},
                        new DataColumn {ColumnName = "BancoDestNalSAT", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "BancoDestExtranjeroSAT",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "NumCtaPago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "AgrupadorSAT", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Grupo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ResidenciaFiscal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumRegIdTrib", DataType = typeof (string)},
                        new DataColumn {ColumnName = "UsoCFDI", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "ValidaCtaContable",
                            DataType = typeof (int)
                        },
                        new DataColumn
                        {
                            ColumnName = "CveFlujoPagosClientes",
                            DataType = typeof (string)
                        },
                        new DataColumn
                        {
                            ColumnName = "CveFlujoPagosProv",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "ValInterna", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveEjecutivo", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegimenFiscalReceptor", DataType = typeof (string)}
                    }
                };

                // No primary key is defined, so two rows with the same Clave or RFC are both kept.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eClient: " + exception.Message);
            }
        }
        /// <summary>
        /// eSupplier shares eClient's leading identity, address, contact and id columns and its
        /// CveCtaContable, CveCtaContableExtra and CveDeptoContableExtra columns. It lacks, among
        /// others, StatusId, DiasCredito, UsoCFDI and CveEjecutivo. Observaciones comes near the
        /// end here but right after Web in eClient, so the two tables line up by name, not by
        /// position.
        /// </summary>
        public static DataTable eSupplier()
        {
            try
            {
                var dataTable = new DataTable("eSupplier")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NombreComercial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Calle", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoExterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NoInterior", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Referencia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Colonia", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Localidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Municipio", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Estado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Pais", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Telefono", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Telefono2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Fax", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Web", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdPais", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IdEstado", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CodigoPostal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ParentId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "IsActive", DataType = typeof (bool)},
                        new DataColumn {ColumnName = "RFCType", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CoreBusinessId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "ExecutiveId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "MarketSegmentId", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Email", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContableExtra", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "CveDeptoContableExtra",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "Observaciones", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ValInterna", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegimenFiscalReceptor", DataType = typeof (string)}
                    }
                };

                // Returns an empty table with no key, so duplicate Clave values are accepted.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eSupplier: " + exception.Message);
            }
        }
        /// <summary>
        /// eEmployee starts with RFC rather than Clave. FechaInicioRelLaboral is a DateTime,
        /// SalarioBaseCotApor and SalarioDiarioIntegrado are decimal, one further column is int,
        /// and every other column is a string, including Antiguedad and the CLAVE_ columns at the
        /// end. gRecibos declares the two salary columns as double, so copying 350.75 from a
        /// receipt row into this table converts the double to a decimal.
        /// </summary>
        public static DataTable eEmployee()
        {
            try
            {
                var dataTable = new DataTable("eEmployee")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "RFC", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RazonSocial", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Nombre", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RFCEmpresa", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RegistroPatronal", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Curp", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "NumSeguridadSocial",
                            DataType = typeof (string)
                        },
                        new DataColumn
                        {
                            ColumnName = "FechaInicioRelLaboral",
                            DataType = typeof (DateTime)
                        },
                        new DataColumn {ColumnName = "Antiguedad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoContrato", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Sindicalizado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoJornada", DataType = typeof (string)},
                        new DataColumn {ColumnName = "TipoRegimen", DataType = typeof (string)},
                        new DataColumn {ColumnName = "NumEmpleado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Departamento", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Puesto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "RiesgoPuesto", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "PeriodicidadPago",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "MetodoDePago", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Banco", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CuentaBancaria", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "SalarioBaseCotApor",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "SalarioDiarioIntegrado",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "ClaveEntFed", DataType = typeof (string)},
                        new DataColumn {ColumnName = "AgrupadorSAT", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "EstatusMigracionEspirit",
                            DataType = typeof (int)
                        },
                        new DataColumn
                        {
                            ColumnName = "CLAVE_EMPRESA",
                            DataType = typeof (string)
                        },
                        new DataColumn
                        {
                            ColumnName = "CLAVE_SUCURSAL",
                            DataType = typeof (string)
                        },
                        new DataColumn
                        {
                            ColumnName = "CLAVE_DEPARTAMENTO",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "CLAVE_PUESTO", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CLAVE_CENTROC", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eEmployee: " + exception.Message);
            }
        }
        /// <summary>
        /// eProduct starts with Clave and mixes decimal columns for price, quantity, stock, weight
        /// and tax, int columns for ids and settings, the DateTime columns fha_ent and fhaSal, the
        /// bool Esrecurrente, and strings for the rest. Impuesto is decimal while Impuestos is a
        /// string, and Impuestos_multid and impuesto_multid are two separate int columns, so each
        /// must be addressed by its exact name.
        /// </summary>
        public static DataTable eProduct()
        {
            try
            {
                // Positions start Clave 0, Descripcion 1, DescripcionLarga 2, IdCategoria 3,
                // ValorUnitario 4. Descuento is a string, unlike ValorUnitario and the
                // PrecioDeVenta columns, which are decimal.
                var dataTable = new DataTable("eProduct")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descripcion", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "DescripcionLarga",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "IdCategoria", DataType = typeof (int)},
                        new DataColumn
                        {
                            ColumnName = "ValorUnitario",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "IdMoneda", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CodigoProducto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Medida", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Empaque", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion1", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CanEmp", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CanUM", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "CantidadMinima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "CantidadMaxima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta2",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta3",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta4",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Peso", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Impuestos", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "Impuestos_multid",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "Exis_TeorC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Exis_TeorU", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Ult_Prec", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fha_ent", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "Ult_Prsa", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fhaSal", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "factor_con", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Cve_Ingred", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "RazonSocialProveedor",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "RFCProveedor", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "PrecioMinimo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioMaximo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "IEPS", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "AfectaExistencia",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "AgrupadorSAT", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProdServ", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveUnidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descuento", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "ValidaCtaContable",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "CostoFijo", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CuentaCompaq", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Esrecurrente", DataType = typeof (bool)},
                        new DataColumn
                        {
                            ColumnName = "impuesto_multid",
                            DataType = typeof (int)
                        }
                    }
                };

                // Returns an empty table without a key.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eProduct: " + exception.Message);
            }
        }
        /// <summary>
        /// Same column names, types and order as eProduct; only the table name differs. An edit to
        /// one of the three product layouts is not applied to the others, so each copy must be
        /// changed on its own to keep them identical.
        /// </summary>
        public static DataTable eProductSupplier()
        {
            try
            {
                var dataTable = new DataTable("eProductSupplier")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descripcion", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "DescripcionLarga",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "IdCategoria", DataType = typeof (int)},
                        new DataColumn
                        {
                            ColumnName = "ValorUnitario",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "IdMoneda", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CodigoProducto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Medida", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Empaque", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion1", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CanEmp", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CanUM", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "CantidadMinima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "CantidadMaxima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta2",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta3",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta4",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Peso", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Impuestos", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "Impuestos_multid",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "Exis_TeorC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Exis_TeorU", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Ult_Prec", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fha_ent", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "Ult_Prsa", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fhaSal", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "factor_con", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Cve_Ingred", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "RazonSocialProveedor",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "RFCProveedor", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "PrecioMinimo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioMaximo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "IEPS", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "AfectaExistencia",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "AgrupadorSAT", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProdServ", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveUnidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descuento", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "ValidaCtaContable",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "CostoFijo", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CuentaCompaq", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Esrecurrente", DataType = typeof (bool)},
                        new DataColumn
                        {
                            ColumnName = "impuesto_multid",
                            DataType = typeof (int)
                        }
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eProductSupplier: " + exception.Message);
            }
        }
        /// <summary>
        /// Builds the third copy of the product layout under the table name eProductTrabajador, the
        /// value held by NameAditionals.eProductEmployee; the method name and the table name do not
        /// match.
        /// </summary>
        public static DataTable eProductEmployee()
        {
            try
            {
                var dataTable = new DataTable("eProductTrabajador")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "Clave", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descripcion", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "DescripcionLarga",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "IdCategoria", DataType = typeof (int)},
                        new DataColumn
                        {
                            ColumnName = "ValorUnitario",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Impuesto", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "IdMoneda", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CodigoProducto", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Medida", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CveCtaContable", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Empaque", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion1", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Agrupacion2", DataType = typeof (string)},
                        new DataColumn {ColumnName = "CanEmp", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "CanUM", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "CantidadMinima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "CantidadMaxima",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta2",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta3",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioDeVenta4",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "Peso", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Impuestos", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "Impuestos_multid",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "Exis_TeorC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Exis_TeorU", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "Ult_Prec", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fha_ent", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "Ult_Prsa", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "fhaSal", DataType = typeof (DateTime)},
                        new DataColumn {ColumnName = "factor_con", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Cve_Ingred", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "RazonSocialProveedor",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "RFCProveedor", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "PrecioMinimo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn
                        {
                            ColumnName = "PrecioMaximo",
                            DataType = typeof (decimal)
                        },
                        new DataColumn {ColumnName = "IEPS", DataType = typeof (decimal)},
                        new DataColumn
                        {
                            ColumnName = "AfectaExistencia",
                            DataType = typeof (string)
                        },
                        new DataColumn {ColumnName = "AgrupadorSAT", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveProdServ", DataType = typeof (string)},
                        new DataColumn {ColumnName = "ClaveUnidad", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Descuento", DataType = typeof (string)},
                        new DataColumn
                        {
                            ColumnName = "ValidaCtaContable",
                            DataType = typeof (int)
                        },
                        new DataColumn {ColumnName = "CostoFijo", DataType = typeof (int)},
                        new DataColumn {ColumnName = "CuentaCompaq", DataType = typeof (int)},
                        new DataColumn {ColumnName = "Esrecurrente", DataType = typeof (bool)},
                        new DataColumn
                        {
                            ColumnName = "impuesto_multid",
                            DataType = typeof (int)
                        }
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.eProductEmployee: " + exception.Message);
            }
        }
        /// <summary>
        /// UUIDExistentes has two columns, NUM_DOC as a decimal and UUID as a string, and no key.
        /// It is not among the tables either dataset builder adds, so a caller gets it only by
        /// calling this method.
        /// </summary>
        public static DataTable UUIDExistentes()
        {
            try
            {
                var dataTable = new DataTable("UUIDExistentes")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "NUM_DOC", DataType = typeof (decimal)},
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)}
                    }
                };

                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.UUIDExistentes: " + exception.Message);
            }
        }

        /// <summary>
        /// AditionalBooksMaster is built with Columns.Add calls instead of an initializer, with the
        /// same result. Book, TableTemp, Fields and FieldsKey are strings and Overwrite is a bool.
        /// </summary>
        public static DataTable AditionalBooksMaster()
        {
            try
            {
                // Columns.Add appends in call order, so Book becomes Columns[0], which the key
                // assignment below takes; moving another column above it would change the key.
                DataTable mDatatable = new DataTable("AditionalBooksMaster");
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "Book",
                    DataType = typeof(string)

                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "TableTemp",
                    DataType = typeof(string)

                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "Fields",
                    DataType = typeof(string)

                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "FieldsKey",
                    DataType = typeof(string)

                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "Overwrite",
                    DataType = typeof(bool)
                });

                // Making Book the primary key also makes it unique and non-null. Adding a row with
                // no Book value throws NoNullAllowedException, and adding a second row with the
                // same Book as an existing one throws ConstraintException. Rows.Find with a Book
                // value then locates its row, and DataSet.Merge matches rows on Book.
                mDatatable.PrimaryKey = new DataColumn[] { mDatatable.Columns[0] };

                return mDatatable;
            }
            catch (Exception exception)
            {
                // Any failure here, including the key assignment, is reported with this factory's
                // prefix.
                throw new Exception("CLS_SchemaTables.AditionalBooksMaster: " + exception.Message);
            }
        }
        /// <summary>
        /// FailImport builds the table named FailImportXml: the eleven header names with NUM_DOC as
        /// long, not the decimal used in most tables, then UUID, Path, Content, DateImport and
        /// ErrorMessage as strings. DateImport is text, so whatever date format a caller writes is
        /// kept as given and not checked.
        /// </summary>
        public static DataTable FailImport()
        {
            try
            {
                // CVE_ENC has to be the first column added, because the key below is taken from
                // Columns[0].
                DataTable mDatatable = new DataTable("FailImportXml");
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_ENC",
                    DataType = typeof(decimal)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_BLOQ",
                    DataType = typeof(decimal)
                });
                // NUM_DOC is long here, so a decimal NUM_DOC copied from gMaestra fits when it is
                // a whole number such as 1500, but a fractional part cannot be kept.
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUM_DOC",
                    DataType = typeof(long)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_ALTA",
                    DataType = typeof(DateTime)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_CAMBIO",
                    DataType = typeof(DateTime)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "USUARIO",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "ULTIMOUSR",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "ACTUALIZADO",
                    DataType = typeof(bool)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUMDOCPADRE",
                    DataType = typeof(decimal)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "BLQPADRE",
                    DataType = typeof(decimal)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "CONT_ENC",
                    DataType = typeof(int)
                });


                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "UUID",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "Path",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "Content",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "DateImport",
                    DataType = typeof(string)
                });
                mDatatable.Columns.Add(new DataColumn
                {
                    ColumnName = "ErrorMessage",
                    DataType = typeof(string)
                });

                // The key is column 0, CVE_ENC, so each row needs its own non-null CVE_ENC: after
                // a row with CVE_ENC 4 is added, adding another with CVE_ENC 4 throws
                // ConstraintException, and adding a row without CVE_ENC throws
                // NoNullAllowedException.
                mDatatable.PrimaryKey = new DataColumn[] { mDatatable.Columns[0] };

                return mDatatable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.AditionalBooksMaster: " + exception.Message);
            }
        }
        /// <summary>
        /// ResumenImport builds the table ResumeImport with four string columns, UUID, Resultado,
        /// FileName and IdMaestra, and none of the shared header columns. IdMaestra is text here
        /// while IdgMaestra elsewhere is double or long, so a numeric id 42 assigned to it is
        /// stored as "42".
        /// </summary>
        public static DataTable ResumenImport()  
        {
            try
            {
                var dataTable = new DataTable("ResumeImport")
                {
                    Columns =
                    {
                        new DataColumn {ColumnName = "UUID", DataType = typeof (string)},
                        new DataColumn {ColumnName = "Resultado", DataType = typeof (string)},
                        new DataColumn {ColumnName = "FileName", DataType = typeof (string)},
                        new DataColumn {ColumnName = "IdMaestra", DataType = typeof (string)}
                    }
                };

                // Returns an empty table without a key, so repeated UUIDs are all kept.
                return dataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ResumenImport: " + exception.Message);
            }
        }
        /// <summary>
        /// ImpuestoLocales builds ImpuestosLocales: the header with NUM_DOC as long, then Version
        /// as a string, IdgMaestra as long, and the decimal totals TotaldeRetenciones and
        /// TotaldeTraslados.
        /// </summary>
        public static DataTable ImpuestoLocales()
        {
            try
            {
                // CVE_ENC is added first because the key assignment at the end takes Columns[0].
                DataTable mDataTable = new DataTable("ImpuestosLocales");
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_ENC",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_BLOQ",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUM_DOC",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_ALTA",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_CAMBIO",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "USUARIO",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ULTIMOUSR",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ACTUALIZADO",
                    DataType = typeof(bool)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUMDOCPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "BLQPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CONT_ENC",
                    DataType = typeof(int)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "Version",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdgMaestra",
                    DataType = typeof(long)
                });
                
                // Both totals are decimal, so 12.50 plus 7.25 is stored as exactly 19.75, with no
                // binary rounding.
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TotaldeRetenciones",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TotaldeTraslados",
                    DataType = typeof(decimal)
                });


                // CVE_ENC becomes the key: it must be unique and non-null, Rows.Find can look rows
                // up by it, and DataSet.Merge matches incoming rows on it instead of appending
                // them.
                mDataTable.PrimaryKey = new DataColumn[]
                    {mDataTable.Columns[0]};
                return mDataTable;
            }
            catch (Exception exception)
            {
                // Failures are reported with the ImpuestoLocales prefix and only the original
                // message text.
                throw new Exception("CLS_SchemaTables.ImpuestoLocales: " + exception.Message);
            }
        }
        /// <summary>
        /// ImpuestoTrasladosLocales builds ImpuestosTrasladosLocales: the header with NUM_DOC as
        /// long, then ImpLocTrasladado and TextAlias as strings, IdgMaestra and IdImpuestoLocal as
        /// long, and TasadeTraslado and Importe as decimal.
        /// </summary>
        public static DataTable ImpuestoTrasladosLocales()
        {
            try
            {
                DataTable mDataTable = new DataTable("ImpuestosTrasladosLocales");
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_ENC",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_BLOQ",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUM_DOC",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_ALTA",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_CAMBIO",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "USUARIO",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ULTIMOUSR",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ACTUALIZADO",
                    DataType = typeof(bool)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUMDOCPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "BLQPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CONT_ENC",
                    DataType = typeof(int)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ImpLocTrasladado",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TextAlias",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdgMaestra",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdImpuestoLocal",
                    DataType = typeof(long)
                });
                // No column has an Expression, so Importe is never derived from TasadeTraslado
                // here; both values are whatever the caller writes.
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TasadeTraslado",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "Importe",
                    DataType = typeof(decimal)
                });

                // Keyed on CVE_ENC alone, so the table holds at most one row per CVE_ENC value. A
                // second row with CVE_ENC 9 is rejected with ConstraintException even if its
                // IdImpuestoLocal differs.
                mDataTable.PrimaryKey = new DataColumn[]
                    {mDataTable.Columns[0]};
                return mDataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ImpuestoLocales: " + exception.Message);
            }
        }
        /// <summary>
        /// Mirrors ImpuestoTrasladosLocales, with ImpLocRetenido and TasadeRetencion in place of
        /// ImpLocTrasladado and TasadeTraslado; all other names, types and positions match, so the
        /// two tables line up column by column.
        /// </summary>
        public static DataTable ImpuestoRetencionesLocales()
        {
            try
            {
                DataTable mDataTable = new DataTable("ImpuestosRetencionesLocales");
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_ENC",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_BLOQ",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUM_DOC",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_ALTA",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_CAMBIO",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "USUARIO",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ULTIMOUSR",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ACTUALIZADO",
                    DataType = typeof(bool)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUMDOCPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "BLQPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CONT_ENC",
                    DataType = typeof(int)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ImpLocRetenido",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TextAlias",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdgMaestra",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdImpuestoLocal",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TasadeRetencion",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "Importe",
                    DataType = typeof(decimal)
                });

                // The same one-row-per-CVE_ENC rule applies as in the traslados table.
                mDataTable.PrimaryKey = new DataColumn[]
                    {mDataTable.Columns[0]};
                return mDataTable;
            }
            catch (Exception exception)
            {
                throw new Exception("CLS_SchemaTables.ImpuestoLocales: " + exception.Message);
            }
        }
        /// <summary>
        /// Divisas: the header with NUM_DOC as long, then IdOperacion as int, UUID, TipoDeOperacion
        /// and Version as strings. Like every table here built with Columns.Add, it is keyed on
        /// column 0.
        /// </summary>
        public static DataTable Divisas()
        {
            try
            {
                DataTable mDataTable = new DataTable("Divisas");
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_ENC",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CVE_BLOQ",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUM_DOC",
                    DataType = typeof(long)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_ALTA",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "FHA_CAMBIO",
                    DataType = typeof(DateTime)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "USUARIO",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ULTIMOUSR",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "ACTUALIZADO",
                    DataType = typeof(bool)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "NUMDOCPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "BLQPADRE",
                    DataType = typeof(decimal)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "CONT_ENC",
                    DataType = typeof(int)
                });
                // IdOperacion is int here but decimal or double in other tables, so a value copied
                // from TipoRelacionCFDI has to be a whole number no larger than 2,147,483,647 to
                // be stored.
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "IdOperacion",
                    DataType = typeof(int)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "UUID",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "TipoDeOperacion",
                    DataType = typeof(string)
                });
                mDataTable.Columns.Add(new DataColumn
                {
                    ColumnName = "Version",
                    DataType = typeof(string)
                });
                
                // CVE_ENC at index 0 is the key, so each row needs a distinct, non-null CVE_ENC.
                mDataTable.PrimaryKey = new DataColumn[]
                    {mDataTable.Columns[0]};
                return mDataTable;
            }
            catch (Exception exception)
            {
                // Failures are reported with the Divisas prefix; as in every factory, the original
                // exception is not attached.
                throw new Exception("CLS_SchemaTables.Divisas: " + exception.Message);
            }
        }
    }
}
