/*
 * Holds one tax withholding: the tax kind, taken from enumImpuestoRetencion, and its amount as a
 * double, each a plain property over a private field.
 */
using System.Xml.Serialization;
using CFDLib.Enumerations;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad de Retencion
    /// </summary>
    public class RetencionEntity
    {
        private enumImpuestoRetencion _impuesto;
        /// <summary>
        /// Retenciones
        /// </summary>   
        public enumImpuestoRetencion Impuesto
        {
            get { return _impuesto; }
            set { _impuesto = value; }
        }

        private double _importe;
        /// <summary>
        /// Importe de la retención
        /// </summary>
        public double Importe
        {
            get { return _importe; }
            set { _importe = value; }
        }
        /// <summary>
        /// Sets only the amount; Impuesto keeps the default value of its enum type, which is zero.
        /// </summary>
        public RetencionEntity()
        {
            _importe = 0;
        }        
    }
}
