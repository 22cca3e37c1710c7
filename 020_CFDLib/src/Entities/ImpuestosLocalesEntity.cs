using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
	/// <summary>
    /// Entidad que contiene los datos del complemento impuestos locales
    /// </summary>
    [Serializable]
    public class ImpuestosLocalesEntity
    {
        private string _version;
        private List<RetencionLocalEntity> _retencionesLocales;
        private List<TrasladoLocalEntity> _trasladosLocales;
        private double? _totaldeRetenciones;
        private double? _totaldeTraslados;

        /// <summary>
        /// Propiedad que expone la versión del complemento
        /// </summary>
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        /// <summary>
        /// Propiedad que expone las retenciones locales
        /// </summary>
        public List<RetencionLocalEntity> RetencionesLocales
        {
            get { return _retencionesLocales; }
            set { _retencionesLocales = value; }
        }

        /// <summary>
        /// Propiedad que expone los traslados locales
        /// </summary>
        public List<TrasladoLocalEntity> TrasladosLocales
        {
            get { return _trasladosLocales; }
            set { _trasladosLocales = value; }
        }

        /// <summary>
        /// Propiedad que expone los totales por retenciones
        /// </summary>
        public double? TotaldeRetenciones
        {
            get { return _totaldeRetenciones; }
            set { _totaldeRetenciones = value; }
        }

        /// <summary>
        /// Propiedad que expone la cantidad de los traslados
        /// </summary>
        public double? TotaldeTraslados
        {
            get { return _totaldeTraslados; }
            set { _totaldeTraslados = value; }
        }

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public ImpuestosLocalesEntity()
        {
            // The complement version defaults to "1.0".
            _version = "1.0";
            _retencionesLocales = new List<RetencionLocalEntity>();
            _trasladosLocales = new List<TrasladoLocalEntity>();
            // The totals start at 0 although the type allows null. They are not recomputed when
            // the lists change.
            _totaldeRetenciones = 0;
            _totaldeTraslados = 0;
        }
        
    }
}
