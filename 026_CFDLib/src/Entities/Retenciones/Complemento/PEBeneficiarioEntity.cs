/*
 * Holds the beneficiary side of the payments-abroad complement: RFC, CURP, NomDenRazSocB, the
 * payment concept and its description, all strings that start as null. PagosaextranjerosEntity
 * holds it next to PENoBeneficiarioEntity.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class PEBeneficiarioEntity
    {
        public class FieldNames
        {
            public const string RFC = "RFC";
            public const string CURP = "CURP";
            public const string RazonSocial = "NomDenRazSocB";
            public const string ConceptoPago = "ConceptoPago";
            public const string Descripcion = "DescripcionConc";

            public FieldNames() { }
        }

        public string RFC { get; set; }

        public string CURP { get; set; }

        public string NomDenRazSocB { get; set; }

        public string ConceptoPago { get; set; }

        public string DescripcionConcepto { get; set; }

        public PEBeneficiarioEntity() { }
    }
}
