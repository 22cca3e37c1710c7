/*
 * Holds one withheld tax line for TotalesEntity.ImpuestosRetenidos: the base and withheld amount
 * as decimals, and the tax and payment type as strings.
 */
namespace CFDLib.Entities.Retenciones
{
    public class ImpRetenidos
    {
        /// <summary>
        /// Keys for the fields; Base and MontoRetenido pair with BaseRet and MontoRet, and Clave
        /// has no matching property.
        /// </summary>
        public class FieldNames
        {
            public const string Base = "BaseImp";            
            public const string Impuesto = "Impuesto";
            public const string MontoRetenido = "montoRet";
            public const string TipoPago = "TipoPagoRet";
            public const string Clave = "idRet";
            public const string TipoPagoRetSAT = "TipoPagoRetSAT";

            public FieldNames() { }
        }

        public decimal BaseRet { get; set; }

        public string Impuesto { get; set; }

        public decimal MontoRet { get; set; }

        public string TipoPagoRet { get; set; }
        public string TipoPagoRetSAT { get; set; }

        public ImpRetenidos() { }
    }
}
