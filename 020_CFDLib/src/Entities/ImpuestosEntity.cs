using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que contiene los datos del complemento impuestos.
    /// </summary>
    [Serializable]
    public class ImpuestosEntity
    {
        private List<RetencionEntity> _retenciones;
        private List<TrasladoEntity> _traslados;
        /// <summary>
        /// Nullable, so null can mean the total is absent, as opposed to zero. The constructor
        /// starts both totals at null.
        /// </summary>
        private double? _totalImpuestosRetenidos;
        private double? _totalImpuestosTrasladados;
    
        /// <summary>
        ///  Dedirata para datos de retenciones tales como retención de impuesto sobre la renta y demás impuestos reglamnetados.
        /// </summary>
        public List<RetencionEntity> Retenciones
        {
            get { return _retenciones; }
            set { _retenciones = value; }
        }

        /// <summary>
        /// Dedicada para obtener datos de la traslación de los impuestos, en general el iva calculado por cada producto o servizo 
        /// de esta factura electrónica.
        /// </summary>
        public List<TrasladoEntity> Traslados
        {
            get { return _traslados; }
            set { _traslados = value; }
        }

        /// <summary>
        /// Propiedad que expone el total de impuestos retenidos.
        /// </summary>
        public double? TotalImpuestosRetenidos
        {
            get { return _totalImpuestosRetenidos; }
            set { _totalImpuestosRetenidos = value; }
        }

        /// <summary>
        /// Propiedad que expone el total de impuestos trasladados.
        /// </summary>
        public double? TotalImpuestosTrasladados
        {
            get { return _totalImpuestosTrasladados; }
            set { _totalImpuestosTrasladados = value; }
        }

        public ImpuestosEntity()
        {
            // The lists start empty, not null, so callers can add to them directly.
            _retenciones = new List<RetencionEntity>();
            _traslados = new List<TrasladoEntity>();
            // This differs from ImpuestosLocalesEntity, whose totals start at 0, not null.
            _totalImpuestosRetenidos = null;
            _totalImpuestosTrasladados = null;
            
        }
    }
}
