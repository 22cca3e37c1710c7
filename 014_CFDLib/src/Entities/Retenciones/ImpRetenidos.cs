/*
 * Holds one retained-tax line: a base, a tax, an amount and two payment-type strings.
 */
namespace CFDLib.Entities.Retenciones
{
    public class ImpRetenidos
    {
        public decimal BaseRet { get; set; }

        public string Impuesto { get; set; }

        public decimal MontoRet { get; set; }

        public string TipoPagoRet { get; set; }

        public string TipoPagoRetSAT { get; set; }

        /// <summary>
        /// Clave ("idRet") has no matching property, and MontoRetenido's value starts with a
        /// lowercase m.
        /// </summary>
        public class FieldNames
        {
            public const string Base = "BaseImp";
            public const string Impuesto = "Impuesto";
            public const string MontoRetenido = "montoRet";
            public const string TipoPago = "TipoPagoRet";
            public const string Clave = "idRet";
            public const string TipoPagoRetSAT = "TipoPagoRetSAT";
        }
    }
}
