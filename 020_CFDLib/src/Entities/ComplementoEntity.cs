using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities.ComercioExteriorConstruccion;
using System.Collections.Generic;
using CFDLib.Entities.Servicios_parciales_construccion;
using CFDLib.Entities.INEConstruccion;
using System;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.RecepcionPagos;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que contiene los datos del complemento
    /// </summary>
    [Serializable]
    public class ComplementoEntity
    {
        /// <summary>
        /// Only the digital tax stamp is created by the constructor. Every other complement stays
        /// null until a caller assigns it, so readers must check for null before using one.
        /// </summary>
        private ImpuestosLocalesEntity _ImpuestosLocales;
        private TimbreFiscalDigitalEntity _TimbreFiscalDigital;
        private NominaEntity _NominaEntity;
        /// <summary>
        /// This list of payroll 1.2 entities is separate from the single Nomina12 property below.
        /// Setting one does not fill the other.
        /// </summary>
        private List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> _NominaEntity12;
        private CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity m_NotarisPublicosEntity;
        private CFDLib.Entities.Complementos.VehiculoUsadoEntity _VehiculoUsado;
        private CFDLib.Entities.Complementos.VentaVehiculosEntity _VentaVehiculos;
        private List<CLS_ServiciosParcialesEntity> m_ServiciosParcialesConstruccion;
        private List<CLS_ComercioExteriorEntity> m_ComercioExteriorConstruccion;
        private List<CLS_INEEntity> m_INEConstruccion;
        private CLS_RecepcionPagos m_RecepcionPagos;
        private CLS_LeyendasFiscales m_LeyendasFiscales;

        /// <summary>
        /// Propiedad que expone lo datos del complemento impuestos locales
        /// </summary>
        public ImpuestosLocalesEntity ImpuestosLocales
        {
            get { return _ImpuestosLocales; }
            set { _ImpuestosLocales = value; }
        }

        /// <summary>
        /// Propieadad que expone lo datos del timbre fiscal digital
        /// </summary>
        public TimbreFiscalDigitalEntity TimbreFiscalDigital
        {
            get { return _TimbreFiscalDigital; }
            set { _TimbreFiscalDigital = value; }
        }

        /// <summary>
        /// Propiedad que expone lo datos del complemento nomina.
        /// </summary>
        public NominaEntity NominaEntity
        {
            get { return _NominaEntity; }
            set { _NominaEntity = value; }
        }

        /// <summary>
        /// Holds several payroll 1.2 complements. It starts as null, not as an empty list.
        /// </summary>
        public List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaEntity12
        {
            get { return _NominaEntity12; }
            set { _NominaEntity12 = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento notario público.
        /// </summary>
        public CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity NotariosPublicosEntity
        {
            get { return m_NotarisPublicosEntity; }
            set { m_NotarisPublicosEntity = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento VehiculoUsado.
        /// </summary>
        public CFDLib.Entities.Complementos.VehiculoUsadoEntity VehiculoUsado
        {
            get { return _VehiculoUsado; }
            set { _VehiculoUsado = value; }
        }
        /// <summary>
        /// Propiedad que expone los datos del complemento VentaVehiculos.
        /// </summary>
        public CFDLib.Entities.Complementos.VentaVehiculosEntity VentaVehiculos
        {
            get { return _VentaVehiculos; }
            set { _VentaVehiculos = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento Servicios de Construcción.
        /// </summary>
        public List<CLS_ServiciosParcialesEntity> ServiciosParcialesContruccion
        {
            get { return m_ServiciosParcialesConstruccion; }
            set { m_ServiciosParcialesConstruccion = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento Comercio Exterior de Construcción.
        /// </summary>
        public List<CLS_ComercioExteriorEntity> ComercioExteriorConstruccion
        {
            get { return m_ComercioExteriorConstruccion; }
            set { m_ComercioExteriorConstruccion = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento "INE Construcción"
        /// </summary>
        public List<CLS_INEEntity> INEConstruccion
        {
            get { return m_INEConstruccion; }
            set { m_INEConstruccion = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del nuevo complemento 'nomina' version 1.2
        /// </summary>
        public CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina12 { get; set; }

        /// <summary>
        /// Propiedad que expone los datos del complemento "Recepción de Pagos"
        /// </summary>
        public CLS_RecepcionPagos RecepcionPagos
        {
            get{ return m_RecepcionPagos;}
            set { m_RecepcionPagos = value;}
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento "Leyendas fiscales"
        /// </summary>
        public CLS_LeyendasFiscales LeyendasFiscales
        {
            get { return m_LeyendasFiscales; }
            set { m_LeyendasFiscales = value; }
        }
                
        /// <summary>
        /// A new complement already carries an empty stamp object, so TimbreFiscalDigital is never
        /// null unless a caller sets it to null.
        /// </summary>
        public ComplementoEntity()
        {
            // Code that reads the stamp fields right after construction gets the stamp entity's
            // own defaults, not a null reference.
            _TimbreFiscalDigital = new TimbreFiscalDigitalEntity();
        }
    }
}
