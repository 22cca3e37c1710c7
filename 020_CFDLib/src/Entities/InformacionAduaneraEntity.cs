using System;

namespace CFDLib.Entities
{
    /// <summary>
    ///Nodo opcional: para incorporar la información aduanera de los productos que se expiden en el comprobante.
    /// </summary>
    [Serializable]
    public class InformacionAduaneraEntity
    {
        private string _numero;
        /// <summary>
        /// The customs date is kept as text with no format enforced, unlike the DateTime fields
        /// elsewhere.
        /// </summary>
        private string _fecha;
        private string _aduana;

        /// <summary>
        /// Propiedad que contiene el numero del pedimento.
        /// </summary>
        public string Numero
        {
            get { return _numero; }
            set { _numero = value; }
        }

        /// <summary>
        /// Propiedad que expone la fecha del pedimento.
        /// </summary>
        public string Fecha
        {
            get { return _fecha; }
            set { _fecha = value; }
        }

        /// <summary>
        /// Propiedad que expone la aduana en donde se realizo el pedimento.
        /// </summary>
        public string Aduana
        {
            get { return _aduana; }
            set { _aduana = value; }
        }

        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public InformacionAduaneraEntity()
        {
            // All three fields start empty rather than null.
            _numero = string.Empty;
            _fecha = string.Empty;
            _aduana = string.Empty;
        }
    }
}
