/*
 * Plain classes that XmlSerializer turns into the payroll complement. PercepcionesEntity holds
 * totals and a list of PercepcionEntity, and each of those may carry HorasExtraEntity rows.
 * OtroPagoEntity may hold subsidy and balance-compensation children, and ReceptorEntity holds
 * employee data with a list of SubContratacionEntity. Properties marked XmlAttribute become
 * attributes, single child objects become elements, and a list becomes a wrapper element named
 * after the property, with one element per item named after the item's class. Nothing here
 * computes or checks values, so totals such as TotalGravado have to be filled by the caller to
 * match the rows.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Complementos.Nomina12
{
    [Serializable]
    public class PercepcionEntity
    {
        [XmlAttribute] public string TipoPercepcion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        /// <summary>
        /// Decimals are value types and have no Specified companion, so ImporteGravado and
        /// ImporteExento are always written, as 0 when unset; a null string attribute is left out
        /// instead.
        /// </summary>
        [XmlAttribute] public decimal ImporteGravado { get; set; }
        [XmlAttribute] public decimal ImporteExento { get; set; }
        /// <summary>
        /// A null AccionesOTitulos writes no element at all.
        /// </summary>
        [XmlElement] public AccionesOTitulosEntity AccionesOTitulos { get; set; }
        /// <summary>
        /// Having no XmlAttribute or XmlElement, this list is written as a HorasExtra wrapper
        /// holding one HorasExtraEntity element per item. A null list writes nothing, while an
        /// empty list writes an empty wrapper.
        /// </summary>
        public List<HorasExtraEntity> HorasExtra { get; set; }
    }

    [Serializable]
    public class PercepcionesEntity
    {
        [XmlAttribute] public decimal TotalSueldos { get; set; }
        [XmlAttribute] public decimal TotalSeparacionIndemnizacion { get; set; }
        [XmlAttribute] public decimal TotalJubilacionPensionRetiro { get; set; }
        [XmlAttribute] public decimal TotalGravado { get; set; }
        [XmlAttribute] public decimal TotalExento { get; set; }
        /// <summary>
        /// The same list rule applies here: a Percepciones wrapper containing PercepcionEntity
        /// elements.
        /// </summary>
        public List<PercepcionEntity> Percepciones { get; set; }
        [XmlElement] public JubilacionPensionRetiroEntity JubilacionPensionRetiro { get; set; }
        [XmlElement] public SeparacionIndemnizacionEntity SeparacionIndemnizacion { get; set; }
    }

    [Serializable]
    public class DeduccionEntity
    {
        [XmlAttribute] public string TipoDeduccion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    public class OtroPagoEntity
    {
        [XmlAttribute] public string TipoOtroPago { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlElement] public SubsidioAlEmpleoEntity SubsidioAlEmpleo { get; set; }
        [XmlElement] public CompensacionSaldosAFavorEntity CompensacionSaldosAFavor { get; set; }
    }

    [Serializable]
    public class HorasExtraEntity
    {
        [XmlAttribute] public string Dias { get; set; }
        [XmlAttribute] public string TipoHoras { get; set; }
        [XmlAttribute] public string HorasExtra { get; set; }
        [XmlAttribute] public decimal ImportePagado { get; set; }
    }

    [Serializable]
    public class SubContratacionEntity
    {
        [XmlAttribute] public string RfcLabora { get; set; }
        [XmlAttribute] public decimal PorcentajeTiempo { get; set; }
    }

    [Serializable]
    public class ReceptorEntity
    {
        [XmlAttribute] public string Curp { get; set; }
        [XmlAttribute] public string NumSeguridadSocial { get; set; }
        /// <summary>
        /// A DateTime attribute is written in xs:dateTime form with its time part. An unset value
        /// is DateTime.MinValue, and it is still emitted.
        /// </summary>
        [XmlAttribute] public DateTime FechaInicioRelLaboral { get; set; }
        /// <summary>
        /// Attribute names are taken from the property names exactly as written, so the non-ASCII
        /// letters here and in NumAñosServicio appear unchanged in the XML.
        /// </summary>
        [XmlAttribute] public string Antigüedad { get; set; }
        [XmlAttribute] public string TipoContrato { get; set; }
        [XmlAttribute] public string Sindicalizado { get; set; }
        [XmlAttribute] public string TipoJornada { get; set; }
        [XmlAttribute] public string TipoRegimen { get; set; }
        [XmlAttribute] public string NumEmpleado { get; set; }
        [XmlAttribute] public string Departamento { get; set; }
        [XmlAttribute] public string Puesto { get; set; }
        [XmlAttribute] public string RiesgoPuesto { get; set; }
        [XmlAttribute] public string PeriodicidadPago { get; set; }
        [XmlAttribute] public string Banco { get; set; }
        [XmlAttribute] public string CuentaBancaria { get; set; }
        [XmlAttribute] public decimal SalarioBaseCotApor { get; set; }
        [XmlAttribute] public decimal SalarioDiarioIntegrado { get; set; }
        [XmlAttribute] public string ClaveEntFed { get; set; }
        /// <summary>
        /// Written as a SubContrataciones wrapper holding SubContratacionEntity elements; nothing
        /// here checks the PorcentajeTiempo values against one another.
        /// </summary>
        public List<SubContratacionEntity> SubContrataciones { get; set; }
    }

    [Serializable]
    public class SubsidioAlEmpleoEntity
    {
        [XmlAttribute] public decimal SubsidioCausado { get; set; }
    }

    [Serializable]
    public class SeparacionIndemnizacionEntity
    {
        [XmlAttribute] public decimal TotalPagado { get; set; }
        [XmlAttribute] public string NumAñosServicio { get; set; }
        [XmlAttribute] public decimal UltimoSueldoMensOrd { get; set; }
        [XmlAttribute] public decimal IngresoAcumulable { get; set; }
        [XmlAttribute] public decimal IngresoNoAcumulable { get; set; }
    }
}
