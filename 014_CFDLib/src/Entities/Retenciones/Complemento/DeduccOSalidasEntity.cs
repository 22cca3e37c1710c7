/*
 * Holds three decimal amounts and one nested IntegracEgresosEntity, which stays null until
 * assigned.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DeduccOSalidasEntity
    {
        public decimal MontTotEgresPeriodo { get; set; }

        public decimal PartPropDelFideicom { get; set; }

        public decimal PropDelMontTot { get; set; }

        public IntegracEgresosEntity IntegracEgresos { get; set; }

        /// <summary>
        /// IntegracEgresos has no constant here because its own class carries one; the value
        /// "PropDelMontTot" is also used by IngresosOEntradasEntity.
        /// </summary>
        public class FieldNames
        {
            public const string MontTotEgresPeriodo = "MontTotEgresPer";
            public const string PartPropDelFideicom = "PartPropDelFide";
            public const string PropDelMontTot = "PropDelMontTot";
        }
    }
}
