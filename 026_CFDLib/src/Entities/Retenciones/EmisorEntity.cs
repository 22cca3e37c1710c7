/*
 * Holds the issuer of a withholding document: RFCEmisor, NomDenRazSocE and CURPE; only CURPE has a
 * key in FieldNames.
 */
namespace CFDLib.Entities.Retenciones
{
    public class EmisorEntity
    {
        public class FieldNames
        {
            public const string CURP = "CURPE";

            public FieldNames() { }
        }

        public string RFCEmisor { get; set; }

        public string NomDenRazSocE { get; set; }

        public string CURPE { get; set; }

        public EmisorEntity() { }
    }
}
