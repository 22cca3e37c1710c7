/*
 * Pairs a transferred tax kind with a double rate and a double amount.
 */
using CFDLib.Enumerations;

namespace CFDLib.Entities
{
    public class TrasladoEntity
    {
        private enumImpuestoTraslado _impuesto;
        private double _tasa;
        private double _importe;

        /// <summary>
        /// Tipo de impuesto
        /// </summary>
        public enumImpuestoTraslado Impuesto
        {
            get { return _impuesto; }
            set { _impuesto = value; }
        }

        /// <summary>
        /// Tasa del impuesto
        /// </summary>
        public double Tasa
        {
            get { return _tasa; }
            set { _tasa = value; }
        }

        /// <summary>
        /// Monto a trasladar
        /// </summary>
        public double Importe
        {
            get { return _importe; }
            set { _importe = value; }
        }

        /// <summary>
        /// Impuesto keeps the enum's zero value. Tasa and Importe aren't linked, so a rate of 0.16
        /// on a base of 100 does not set Importe to 16, and the caller computes it.
        /// </summary>
        public TrasladoEntity()
        {
            _importe = 0;
            _tasa = 0;
        }
    }
}
