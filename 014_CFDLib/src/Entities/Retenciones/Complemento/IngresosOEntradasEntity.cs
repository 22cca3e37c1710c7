/*
 * Holds three decimal amounts and a nested IntegracIngresosEntity that stays null until set, with
 * the same shape as DeduccOSalidasEntity on the income side.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IngresosOEntradasEntity
    {
        public decimal MontTotEntradasPeriodo { get; set; }

        public decimal PartPropAcumDelFideicom { get; set; }

        public decimal PropDelMontTot { get; set; }

        public IntegracIngresosEntity IntegracIngresos { get; set; }

        /// <summary>
        /// "MontTotEntradas" and "PartPropAcumDel" are each the first 15 characters of their
        /// property name.
        /// </summary>
        public class FieldNames
        {
            public const string MontTotEntradasPeriodo = "MontTotEntradas";
            public const string PartPropAcumDelFideicom = "PartPropAcumDel";
            public const string PropDelMontTot = "PropDelMontTot";
        }
    }
}
