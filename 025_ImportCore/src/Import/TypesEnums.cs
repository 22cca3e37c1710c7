/*
 * Groups the import modes with constant labels for the data origins.
 */
namespace ImportCore.Import
{
    public class TypesEnums
    {
        /// <summary>
        /// Values run 0 to 3 in declaration order.
        /// </summary>
        public enum TypeImport { WebService, Scrapping, Plain, UploadXml }

        public class OrigenDatos
        {
            public const string Facturak = "Clientes";
            public const string ValidaNET = "Proveedores";
            public const string ReciboNET = "Recibos de Nómina";
        }
    }
}
