/*
 * Pairs a retention tax kind from enumImpuestoRetencion with a double amount.
 */
using CFDLib.Enumerations;

namespace CFDLib.Entities
{
    public class RetencionEntity
    {
        private enumImpuestoRetencion _impuesto;
        private double _importe;

        /// <summary>
        /// Tipo de impuesto retenido
        /// </summary>
        public enumImpuestoRetencion Impuesto
        {
            get { return _impuesto; }
            set { _impuesto = value; }
        }

        /// <summary>
        /// Monto a retener
        /// </summary>
        public double Importe
        {
            get { return _importe; }
            set { _importe = value; }
        }

        /// <summary>
        /// Impuesto is not set here, so it starts as the enum's zero value; Importe is double, so a
        /// sum such as 0.1 + 0.2 gives 0.30000000000000004.
        /// </summary>
        public RetencionEntity()
        {
            _importe = 0;
        }
    }
}
