/*
 * Holds the non-beneficiary side of the payments-abroad complement: PaisDeResidParaEfecFisc, the
 * payment concept and its description, all strings that start as null.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class PENoBeneficiarioEntity
    {
        public class FieldNames
        {
            public const string PaisDeResidParaEfecFisc = "PaisDeResidPara";
            public const string ConceptoPago = "ConceptoPago";
            public const string DescripcionConcepto = "DescripcionConc";

            public FieldNames() { }
        }

        public string PaisDeResidParaEfecFisc { get; set; }

        public string ConceptoPago { get; set; }

        public string DescripcionConcepto { get; set; }

        public PENoBeneficiarioEntity() { }
    }
}
