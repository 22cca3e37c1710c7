/*
 * Holds one concept string for the inflow breakdown, referenced from
 * IngresosOEntradasEntity.IntegracIngresos; it starts as null.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IntegracIngresosEntity
    {
        public class FieldNames
        {
            public const string Concepto = "ConceptoIngresos";

            public FieldNames() { }
        }

        public string Concepto { get; set; }

        public IntegracIngresosEntity() { }
    }
}
