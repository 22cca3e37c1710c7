/*
 * Holds one Concepto string, together with its constant "ConceptoIngresos".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IntegracIngresosEntity
    {
        public string Concepto { set; get; }

        public class FieldNames
        {
            public const string Concepto = "ConceptoIngresos";
        }
    }
}
