using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
    /// <summary>
    /// Clase que expone la información de la lista deducciones
    /// </summary>
    [Serializable]
    public class DeduccionesEntity
    {
        /// <summary>
        /// These totals are stored, not summed from the list. For example, deductions of 100 and 50
        /// taxable require TotalGravado to be set to 150 by the caller.
        /// </summary>
        private decimal _TotalGravado;
        private decimal _TotalExento;
        private List<DeduccionEntity> _DeduccionEntity;

        /// <summary>
        /// Propiedad que expone Total Gravado
        /// </summary>
        public decimal TotalGravado
        {
            get { return _TotalGravado; }
            set { _TotalGravado = value; }
        }

        /// <summary>
        /// Propiedad que expone TotalExento
        /// </summary>
        public decimal TotalExento
        {
            get { return _TotalExento; }
            set { _TotalExento = value; }
        }

        /// <summary>
        /// Propiedad que expone la lista de deducciones
        /// </summary>
        public List<DeduccionEntity> DeduccionEntity
        {
            get { return _DeduccionEntity; }
            set { _DeduccionEntity = value; }
        }

        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public DeduccionesEntity()
        {
            _TotalGravado = 0;
            _TotalExento = 0;
            // The list is created here, so it is empty rather than null after construction.
            _DeduccionEntity = new List<DeduccionEntity>();
        }
    }
}
