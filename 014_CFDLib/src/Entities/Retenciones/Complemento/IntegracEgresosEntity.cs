/*
 * Holds one Concepto string, together with its constant "ConceptoEgresos".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IntegracEgresosEntity
    {
        public string Concepto { get; set; }

        public class FieldNames
        {
            public const string Concepto = "ConceptoEgresos";
        }
    }
}
