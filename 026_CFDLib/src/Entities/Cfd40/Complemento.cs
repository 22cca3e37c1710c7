/*
 * Holds the optional complement sections of a CFDI 4.0 document. Each section is a plain property
 * with no validation, and it stays null until assigned, so callers must null-check any section
 * they read. Payroll, foreign trade, INE and partial construction services are lists, so one
 * document can carry several of each. Four separate CartaPorte properties come from different
 * namespaces and can be set independently; nothing here makes them exclusive. Callers fill in
 * whichever sections apply and leave the rest null.
 */
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities.Complementos.RecepcionPagos;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.INEConstruccion;
using CFDLib.Entities.Servicios_parciales_construccion;
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd40
{
    public class Complemento
    {
        /// <summary>
        /// The private fields hold exactly what the matching properties set; nothing is copied or
        /// checked on the way in or out.
        /// </summary>
        private ImpuestosLocalesEntity _ImpuestosLocales;
        private List<Complementos.Nomina12.NominaEntity> _NominaEntity12;
        private CLS_RecepcionPagos _RecepcionPagos;
        private List<CLS_ComercioExteriorEntity> _ComercioExterior;
        private List<CLS_INEEntity> _INEConstruccion;
        private CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity _NotariosPublicos;
        private List<CLS_ServiciosParcialesEntity> _ServiciosParciales;
        private VentaVehiculosEntity _VentaVehiculos;
        private VehiculoUsadoEntity _VehiculoUsado;
        private CLS_LeyendasFiscales _LeyendasFiscales;
        private CFDLib.Entities.Complementos.CartaPorte.CartaPorte _CartaPorte;
        private CFDLib.Entities.Complementos.CartaPorte20.CartaPorte _CartaPorte20;



        /// <summary>
        /// A list reference is stored as-is, so later changes to the caller's list show up here.
        /// </summary>
        public List<Complementos.Nomina12.NominaEntity> NominaEntity12 { get => _NominaEntity12; set => _NominaEntity12 = value; }

        public CLS_RecepcionPagos RecepcionPagos { get => _RecepcionPagos; set => _RecepcionPagos = value; }
        public List<CLS_ComercioExteriorEntity> ComercioExterior { get => _ComercioExterior; set => _ComercioExterior = value; }

        public ImpuestosLocalesEntity ImpuestosLocales { get => _ImpuestosLocales; set => _ImpuestosLocales = value; }
        public List<CLS_INEEntity> INEConstruccion { get => _INEConstruccion; set => _INEConstruccion = value; }
        public CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity NotariosPublicos { get => _NotariosPublicos; set => _NotariosPublicos = value; }
        public List<CLS_ServiciosParcialesEntity> ServiciosParciales { get => _ServiciosParciales; set => _ServiciosParciales = value; }
        public VentaVehiculosEntity VentaVehiculos { get => _VentaVehiculos; set => _VentaVehiculos = value; }
        public VehiculoUsadoEntity VehiculoUsado { get => _VehiculoUsado; set => _VehiculoUsado = value; }
        public CLS_LeyendasFiscales LeyendasFiscales { get => _LeyendasFiscales; set => _LeyendasFiscales = value; }
        public CFDLib.Entities.Complementos.CartaPorte.CartaPorte CartaPorte { get => _CartaPorte; set => _CartaPorte = value; }
        public CFDLib.Entities.Complementos.CartaPorte20.CartaPorte CartaPorte20 { get => _CartaPorte20; set => _CartaPorte20 = value; }
        /// <summary>
        /// These two are auto-properties without explicit backing fields, but they behave the same
        /// as the properties above.
        /// </summary>
        public CFDLib.Entities.Complementos.CartaPorte30.CartaPorte CartaPorte30 { get; set; }
        public CFDLib.Entities.Complementos.CartaPorte31.CartaPorte CartaPorte31 { get; set; }
    }
}
