/*
 * Defines a single line item (PercepcionEntity) and a container (PercepcionesEntity) that holds a
 * list of items plus two totals. Both constructors give every field a non-null starting value, and
 * the container's list is ready for Add. The totals are plain properties, not sums, so whoever
 * fills the list also sets TotalGravado and TotalExento.
 */
using System.Collections.Generic;

namespace CFDLib.Entities
{
    public class PercepcionEntity
    {
        private string _TipoPercepcion;
        private string _Clave;
        private string _Concepto;
        private decimal _ImporteGravado;
        private decimal _ImporteExento;

        public string TipoPercepcion
        {
            get { return _TipoPercepcion; }
            set { _TipoPercepcion = value; }
        }
        public string Clave
        {
            get { return _Clave; }
            set { _Clave = value; }
        }
        public string Concepto
        {
            get { return _Concepto; }
            set { _Concepto = value; }
        }
        public decimal ImporteGravado
        {
            get { return _ImporteGravado; }
            set { _ImporteGravado = value; }
        }
        public decimal ImporteExento
        {
            get { return _ImporteExento; }
            set { _ImporteExento = value; }
        }

        /// <summary>
        /// Strings start empty and amounts start at zero, so a new item reads as blank rather than
        /// null.
        /// </summary>
        public PercepcionEntity()
        {
            _TipoPercepcion = "";
            _Clave = string.Empty;
            _Concepto = string.Empty;
            _ImporteGravado = default(decimal);
            _ImporteExento = default(decimal);
        }
    }
    public class PercepcionesEntity
    {
        private decimal _TotalGravado;
        private decimal _TotalExento;
        private List<PercepcionEntity> _PersepcionEntity;
        /// <summary>
        /// Nothing here sums ImporteGravado over the list, so this total can disagree with the
        /// items unless the caller keeps them in step.
        /// </summary>
        public decimal TotalGravado
        {
            get { return _TotalGravado; }
            set { _TotalGravado = value; }
        }
        public decimal TotalExento
        {
            get { return _TotalExento; }
            set { _TotalExento = value; }
        }
        public List<PercepcionEntity> PersepcionEntity
        {
            get { return _PersepcionEntity; }
            set { _PersepcionEntity = value; }
        }

        public PercepcionesEntity()
        {
            _TotalGravado = default(decimal);
            _TotalExento = default(decimal);
            // Because the list is created here, callers can Add items right after construction;
            // setting the property to null brings back the null case.
            _PersepcionEntity = new List<PercepcionEntity>();
        }
    }
}
