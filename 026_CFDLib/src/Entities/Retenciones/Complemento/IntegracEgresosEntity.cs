/*
 * Holds one concept string for the outflow breakdown, referenced from
 * DeduccOSalidasEntity.IntegracEgresos; it starts as null.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IntegracEgresosEntity
    {
        public class FieldNames
        {
            public const string Concepto = "ConceptoEgresos";

            public FieldNames() { }
        }

        public string Concepto { get; set; }

        public IntegracEgresosEntity() { }
    }
}
