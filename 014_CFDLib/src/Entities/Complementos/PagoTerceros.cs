/*
 * XmlSerializer classes for the third-party-account complement. CLS_PorCuentadeTerceros is the
 * root and ties together the fiscal address, customs data, a list of CLS_Parte items, a property
 * account number and a CLS_Impuestos block with retentions and transfers. XmlType binds every
 * class here to the terceros namespace, which keeps their XML type names apart from the like-named
 * classes in RecepcionPagos. The classes only hold data: no amount is derived or checked, so
 * Importe on each part and each tax line must be set by whoever builds the object.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Complementos.PagoTerceros
{
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_PorCuentadeTerceros
    {
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlElement] public CLS_PorCuentadeTercerosInformacionFiscalTercero InformacionFiscalTercero { get; set; }
        [XmlElement] public CLS_PorCuentadeTercerosInformacionAduanera InformacionAduanera { get; set; }
        /// <summary>
        /// Written as a Parte wrapper with one CLS_Parte element per item; a null list omits it.
        /// </summary>
        public List<CLS_Parte> Parte { get; set; }
        [XmlElement] public CLS_PorCuentadeTercerosCuentaPredial CuentaPredial { get; set; }
        [XmlElement] public CLS_Impuestos Impuestos { get; set; }
        /// <summary>
        /// It is declared after the child elements, but as an attribute it is still written on the
        /// root start tag with Version, RFC and Nombre.
        /// </summary>
        [XmlAttribute] public string RegimenFiscal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_Traslado
    {
        [XmlAttribute] public string Impuesto { get; set; }
        /// <summary>
        /// Tasa and TasaOCuota are both decimals and cannot be omitted, so each is written next to
        /// Base, as 0 when unset.
        /// </summary>
        [XmlAttribute] public decimal Tasa { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Base { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_Retencion
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_Parte
    {
        /// <summary>
        /// Each part may carry its own customs records, written as an InformacionAduanera wrapper
        /// of CLS_InformacionAduanera elements.
        /// </summary>
        public List<CLS_InformacionAduanera> InformacionAduanera { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_InformacionAduanera
    {
        [XmlAttribute] public string Numero { get; set; }
        /// <summary>
        /// Written in xs:dateTime form; an unset date goes out as DateTime.MinValue rather than
        /// being dropped.
        /// </summary>
        [XmlAttribute] public DateTime Fecha { get; set; }
        [XmlAttribute] public string Aduana { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_PorCuentadeTercerosInformacionFiscalTercero
    {
        [XmlAttribute] public string Calle { get; set; }
        [XmlAttribute] public string NoExterior { get; set; }
        [XmlAttribute] public string NoInterior { get; set; }
        [XmlAttribute] public string Colonia { get; set; }
        [XmlAttribute] public string Localidad { get; set; }
        [XmlAttribute] public string Referencia { get; set; }
        [XmlAttribute] public string Municipio { get; set; }
        [XmlAttribute] public string Estado { get; set; }
        [XmlAttribute] public string Pais { get; set; }
        [XmlAttribute] public string CodigoPostal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_PorCuentadeTercerosInformacionAduanera
    {
        /// <summary>
        /// Has the same three fields as CLS_InformacionAduanera but is a separate type, used only
        /// for the single customs element on the root.
        /// </summary>
        [XmlAttribute] public string Numero { get; set; }
        [XmlAttribute] public DateTime Fecha { get; set; }
        [XmlAttribute] public string Aduana { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_PorCuentadeTercerosCuentaPredial
    {
        [XmlAttribute] public string Numero { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/terceros")]
    public class CLS_Impuestos
    {
        /// <summary>
        /// The two lists become Retenciones and Traslados wrappers; a null list writes nothing and
        /// an empty one writes an empty wrapper.
        /// </summary>
        public List<CLS_Retencion> Retenciones { get; set; }
        public List<CLS_Traslado> Traslados { get; set; }
    }
}
