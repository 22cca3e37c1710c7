using System.Xml.Serialization;
using CFDLib.Enumerations;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad Traslado
    /// </summary>
    public class TrasladoEntity
    {
        private enumImpuestoTraslado _impuesto;
        /// <summary>
        /// Impuestos a trasladar
        /// </summary>
        public enumImpuestoTraslado Impuesto
        {
            get { return _impuesto; }
            set { _impuesto = value; }
        }

        /// <summary>
        /// Rate and amount are doubles and start at zero, while Impuesto keeps the enum's
        /// zero-valued member until it is assigned.
        /// </summary>
        private double _tasa;
        /// <summary>
        /// Tasa del impuesto 
        /// </summary>
        public double Tasa
        {
            get { return _tasa; }
            set { _tasa = value; }
        }

        private double _importe;
        /// <summary>
        /// Importe a Trasladar
        /// </summary>
        public double Importe
        {
            get { return _importe; }
            set { _importe = value; }
        }
        public TrasladoEntity()
        {
            _importe = 0;
            _tasa = 0;
        }
    }
}
