/*
 * Holds one local withholding: a name string for the local tax, plus its rate and its amount, both
 * doubles, as plain properties over private fields.
 */
namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad Retenciones Locales
    /// </summary>
    public class RetencionLocalEntity
    {
        private string _ImpLocRetenido;
        /// <summary>
        /// Implocal Retenido
        /// </summary>
        public string ImpLocRetenido
        {
            get { return _ImpLocRetenido; }
            set { _ImpLocRetenido = value; }
        }

        private double _TasadeRetencion;
        /// <summary>
        /// Tasa Retencion
        /// </summary>
        public double TasadeRetencion
        {
            get { return _TasadeRetencion; }
            set { _TasadeRetencion = value; }
        }

        private double _Importe;
        /// <summary>
        /// Importe
        /// </summary>
        public double Importe
        {
            get { return _Importe; }
            set { _Importe = value; }
        }
        /// <summary>
        /// Starts the name as an empty string rather than null, so callers can read or concatenate
        /// ImpLocRetenido without a null check; rate and amount start at zero.
        /// </summary>
        public RetencionLocalEntity()
        {
            _ImpLocRetenido = "";
            _TasadeRetencion = 0;
            _Importe = 0;
        }
    }
}
