/*
 * Holds one local retained tax as plain properties: its name, its rate and its amount.
 */
namespace CFDLib.Entities
{
    public class RetencionLocalEntity
    {
        private string _ImpLocRetenido;
        private double _TasadeRetencion;
        private double _Importe;

        public string ImpLocRetenido { get { return _ImpLocRetenido; } set { _ImpLocRetenido = value; } }

        public double TasadeRetencion { get { return _TasadeRetencion; } set { _TasadeRetencion = value; } }

        public double Importe { get { return _Importe; } set { _Importe = value; } }

        /// <summary>
        /// All three fields start empty or zero; Importe is stored, not computed from
        /// TasadeRetencion, so the caller keeps the two consistent.
        /// </summary>
        public RetencionLocalEntity() { _ImpLocRetenido = ""; _TasadeRetencion = 0; _Importe = 0; }
    }
}
