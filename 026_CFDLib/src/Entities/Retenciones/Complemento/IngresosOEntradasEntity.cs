/*
 * Holds the inflow part of a non-business trust complement: three decimal amounts and an optional
 * IntegracIngresosEntity, mirroring DeduccOSalidasEntity on the outflow side.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IngresosOEntradasEntity
    {
        public class FieldNames
        {
            public const string MontTotEntradasPeriodo = "MontTotEntradas";
            public const string PartPropAcumDelFideicom = "PartPropAcumDel";
            public const string PropDelMontTot = "PropDelMontTot";

            public FieldNames() { }
        }

        public decimal MontTotEntradasPeriodo { get; set; }

        public decimal PartPropAcumDelFideicom { get; set; }

        public decimal PropDelMontTot { get; set; }

        /// <summary>
        /// Null until set; the constructor does not create it.
        /// </summary>
        public IntegracIngresosEntity IntegracIngresos { get; set; }

        public IngresosOEntradasEntity() { }
    }
}
