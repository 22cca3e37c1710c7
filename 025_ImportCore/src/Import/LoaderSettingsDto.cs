using System.Collections.Generic;

namespace ImportCore.Import
{
    /// <summary>
    /// How LoaderDataSet imports: the company RFC decides each document's origin, the flags
    /// which catalog books are filled, TipoFecha which date sets the month ("Fecha de Timbrado"
    /// or the invoice date), and Overwrite whether stored UUIDs are replaced or refused.
    /// </summary>
    public class LoaderSettingsDto
    {
        public TypesEnums.TypeImport ImportType { get; set; }
        public bool KeepFiles { get; set; }
        public bool Overwrite { get; set; }
        public int SolicitudId { get; set; }
        public string IdSolicitud { get; set; }
        public bool Clients { get; set; }
        public bool Suppliers { get; set; }
        public bool Employees { get; set; }
        public bool Products { get; set; }
        public bool ProductSuppliers { get; set; }
        public bool ProductEmployees { get; set; }
        public string FolderErrorsDefault { get; set; }
        public string TipoFecha { get; set; }
        public string User { get; set; }
        public string RFCCompany { get; set; }
        public List<AroupingsDto> Aroupings { get; set; } = new List<AroupingsDto>();
    }
}
