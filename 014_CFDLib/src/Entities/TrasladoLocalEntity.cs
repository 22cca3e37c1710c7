/*
 * Holds one local transferred tax as plain properties: its name, its rate and its amount.
 */
namespace CFDLib.Entities
{
    public class TrasladoLocalEntity
    {
        private string _ImpLocTrasladado;
        private double _TasadeTraslado;
        private double _Importe;

        public string ImpLocTrasladado { get { return _ImpLocTrasladado; } set { _ImpLocTrasladado = value; } }

        public double TasadeTraslado { get { return _TasadeTraslado; } set { _TasadeTraslado = value; } }

        public double Importe { get { return _Importe; } set { _Importe = value; } }

        /// <summary>
        /// The name starts empty and the numbers start at zero; Importe is stored, not computed
        /// from TasadeTraslado.
        /// </summary>
        public TrasladoLocalEntity() { _ImpLocTrasladado = ""; _TasadeTraslado = 0; _Importe = 0; }
    }
}
