/*
 * Holds the issuer's RFC, name, CURP and regime as strings, and only CURPE has a FieldNames
 * constant.
 */
namespace CFDLib.Entities.Retenciones
{
    public class EmisorEntity
    {
        public string RFCEmisor { get; set; }

        public string NomDenRazSocE { get; set; }

        public string CURPE { get; set; }

        public string RegimenFiscalE { get; set; }

        public class FieldNames
        {
            public const string CURP = "CURPE";
        }
    }
}
