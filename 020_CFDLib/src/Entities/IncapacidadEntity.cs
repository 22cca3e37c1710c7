using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que contiene la información del nodo Incapacidades
    /// </summary>
    [Serializable]
    public class IncapacidadEntity
    {
        /// <summary>
        /// Days of disability are decimal, so partial days are allowed.
        /// </summary>
        private decimal _DiasIncapacidad;
        /// <summary>
        /// A type code stored as an int, with 0 after construction.
        /// </summary>
        private int _TipoIncapacidad;
        private decimal _Descuento;

        /// <summary>
        /// Propiedad que expone los Dias de Incapacidades
        /// </summary>
        public decimal DiasIncapacidad
        {
            get { return _DiasIncapacidad; }
            set { _DiasIncapacidad = value; }
        }

        /// <summary>
        /// Propiedad que expone el tipo de incapacidad
        /// </summary>
        public int TipoIncapacidad
        {
            get { return _TipoIncapacidad; }
            set { _TipoIncapacidad = value; }
        }

        /// <summary>
        /// Propiedad que expone el descuento
        /// </summary>
        public decimal Descuento
        {
            get { return _Descuento; }
            set { _Descuento = value; }
        }

        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public IncapacidadEntity()
        {
            _Descuento = 0;
            _DiasIncapacidad = 0;
            _TipoIncapacidad = 0;
            
        }
    }
}
