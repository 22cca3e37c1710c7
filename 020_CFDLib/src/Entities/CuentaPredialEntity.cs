using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Clase que expone los datos del predial
    /// </summary>
    [Serializable]
    public class CuentaPredialEntity
    {
        /// <summary>
        /// Starts empty rather than null.
        /// </summary>
        private string _cuentaPredial;

        /// <summary>
        /// Nuermo de cuenta predial
        /// </summary>
        public string CuentaPredial
        {
            get { return _cuentaPredial; }
            set { _cuentaPredial = value; }
        }

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public CuentaPredialEntity()
        {
            _cuentaPredial = string.Empty;
        }
    }
}
