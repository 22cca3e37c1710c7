/*
 * Holds the outflow part of a non-business trust complement: three decimal amounts and an optional
 * IntegracEgresosEntity, which stays null until a caller sets it.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DeduccOSalidasEntity
    {
        /// <summary>
        /// Keys for the three amounts; IntegracEgresos has no key here.
        /// </summary>
        public class FieldNames
        {
            public const string MontTotEgresPeriodo = "MontTotEgresPer";
            public const string PartPropDelFideicom = "PartPropDelFide";
            public const string PropDelMontTot = "PropDelMontTot";

            public FieldNames() { }
        }

        public decimal MontTotEgresPeriodo { get; set; }

        public decimal PartPropDelFideicom { get; set; }

        public decimal PropDelMontTot { get; set; }

        public IntegracEgresosEntity IntegracEgresos { get; set; }

        public DeduccOSalidasEntity() { }
    }
}
