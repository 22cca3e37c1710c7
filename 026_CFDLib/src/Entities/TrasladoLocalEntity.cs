/*
 * Holds one local transferred tax: its name string, plus its rate and amount as doubles, each a
 * plain property over a private field, mirroring RetencionLocalEntity on the withholding side.
 */
namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad Traslado Local
    /// </summary>
    public class TrasladoLocalEntity
    {
        private string _ImpLocTrasladado;
        /// <summary>
        /// Implocal Trasladado
        /// </summary>
        public string ImpLocTrasladado
        {
            get { return _ImpLocTrasladado; }
            set { _ImpLocTrasladado = value; }
        }

        private double _TasadeTraslado;
        /// <summary>
        /// Tasa Traslado
        /// </summary>
        public double TasadeTraslado
        {
            get { return _TasadeTraslado; }
            set { _TasadeTraslado = value; }
        }

        private double _Importe;
        /// <summary>
        /// Impporte Trasladado
        /// </summary>
        public double Importe
        {
            get { return _Importe; }
            set { _Importe = value; }
        }

        /// <summary>
        /// Starts the name as an empty string rather than null, and the rate and amount at zero, so
        /// a new instance can be read without null checks.
        /// </summary>
        public TrasladoLocalEntity()
        {
            _ImpLocTrasladado = "";
            _TasadeTraslado = 0;
            _Importe = 0;
        }
    }
}
