using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Clase que contiene la información de las deducciones.
    /// </summary>
    [Serializable]
    public class DeduccionEntity
    {
        private string _TipoDeduccion;
        private string _Clave;
        private string _Concepto;
        /// <summary>
        /// The amounts are decimal, not double like the invoice totals, so mixing them requires
        /// explicit conversion.
        /// </summary>
        private decimal _ImporteGravado;
        private decimal _ImporteExento;

        /// <summary>
        /// Propiedad que expone el tipo de deducción
        /// </summary>
        public string TipoDeduccion
        {
            get { return _TipoDeduccion; }
            set { _TipoDeduccion = value; }
        }

        /// <summary>
        /// Propiedad que expone la clave de deducción.
        /// </summary>
        public string Clave
        {
            get { return _Clave; }
            set { _Clave = value; }
        }

        /// <summary>
        /// Propiedad que expone el concepto de deducción.
        /// </summary>
        public string Concepto
        {
            get { return _Concepto; }
            set { _Concepto = value; }
        }

        /// <summary>
        /// Propiedad que expone el importe gravado.
        /// </summary>
        public decimal ImporteGravado
        {
            get { return _ImporteGravado; }
            set { _ImporteGravado = value; }
        }

        /// <summary>
        /// Propiedad que expone el importe exento.
        /// </summary>
        public decimal ImporteExento
        {
            get { return _ImporteExento; }
            set { _ImporteExento = value; }
        }

        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public DeduccionEntity()
        {
            _Clave = string.Empty;
            _Concepto = string.Empty;
            _ImporteExento = 0;
            _ImporteGravado = 0;
            _TipoDeduccion = "";

        }
    }
}
