/*
 * Describes the XML shape of a version 4.0 comprobante in the cfd/4 namespace, using the same
 * mapping pattern as the 3.3 model. Scalars become unqualified attributes and objects become child
 * elements. Null references are dropped, while decimals and DateTime have no Specified flags and
 * are always written. Several properties give an explicit XML name, so the C# name and the
 * document name differ. IsCancelled and CadenaOriginal stay out of the XML.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Cfd40
{
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Comprobante
    {
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public DateTime Fecha { get; set; }
        [XmlAttribute] public string Sello { get; set; }
        [XmlAttribute] public string NoCertificado { get; set; }
        [XmlAttribute] public string Certificado { get; set; }
        [XmlAttribute] public decimal SubTotal { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public string TipoDeComprobante { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        /// <summary>
        /// Attribute and element properties are interleaved here. XmlSerializer writes every
        /// attribute on the start tag first, then the elements in declaration order:
        /// CfdiRelacionados, Emisor, Receptor, Conceptos, Complemento, Impuestos,
        /// ComplementoDetallista.
        /// </summary>
        [XmlElement] public CfdiRelacionados CfdiRelacionados { get; set; }
        [XmlElement] public Emisor Emisor { get; set; }
        [XmlElement] public Receptor Receptor { get; set; }
        [XmlElement] public Conceptos Conceptos { get; set; }
        [XmlElement] public Complemento Complemento { get; set; }
        [XmlElement] public Impuestos Impuestos { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        [XmlAttribute] public string FormaPago { get; set; }
        [XmlAttribute] public string CondicionesDePago { get; set; }
        /// <summary>
        /// Descuento and TipoCambio have no Specified companion, so both are written as 0 when
        /// never set.
        /// </summary>
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public decimal TipoCambio { get; set; }
        [XmlAttribute] public decimal Total { get; set; }
        /// <summary>
        /// The XML name is fixed by the attribute argument. Renaming the property leaves the
        /// document unchanged, while editing the string renames the attribute for both writing and
        /// reading.
        /// </summary>
        [XmlAttribute("Exportacion")] public string ExportacionSAT { get; set; }
        [XmlAttribute] public string MetodoPago { get; set; }
        [XmlAttribute] public string Confirmacion { get; set; }
        /// <summary>
        /// Periodicidad, Meses and Año are plain strings, so their text is written as set without
        /// any format check. The Año name must match the input exactly, including the ñ, for
        /// reading to fill AnioSAT.
        /// </summary>
        [XmlAttribute("Periodicidad")] public string PeriodicidadSAT { get; set; }
        [XmlAttribute("Meses")] public string MesesSAT { get; set; }
        [XmlAttribute("Año")] public string AnioSAT { get; set; }
        [XmlElement] public ComplementoDetallista ComplementoDetallista { get; set; }
        /// <summary>
        /// Ignored by XmlSerializer in both directions, so a deserialized instance holds false and
        /// null here.
        /// </summary>
        [XmlIgnore] public bool IsCancelled { get; set; }
        [XmlIgnore] public string CadenaOriginal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Emisor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
        /// <summary>
        /// A string attribute like the rest of Emisor, omitted when null.
        /// </summary>
        [XmlAttribute] public string FacAtrAdquirente { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Receptor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string DomicilioFiscalReceptor { get; set; }
        [XmlAttribute] public string RegimenFiscalReceptor { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
    }

    /// <summary>
    /// Child elements come out in declaration order: Impuestos, the InformacionAduanera wrapper,
    /// CuentaPredial, the Parte wrapper, then ComplementoConcepto. NoIdentificacion, Unidad,
    /// Descuento and ObjetoImpuesto sit on the start tag, with Descuento always written.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Concepto
    {
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlElement] public Impuestos Impuestos { get; set; }
        /// <summary>
        /// A list without [XmlElement], so it is written as a wrapper element named after the
        /// property with one child per entry. Parte below works the same way.
        /// </summary>
        public List<InformacionAduanera> InformacionAduanera { get; set; }
        [XmlElement] public CuentaPredial CuentaPredial { get; set; }
        public List<Parte> Parte { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string ObjetoImpuesto { get; set; }
        [XmlElement] public ComplementoConcepto ComplementoConcepto { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Traslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Retencion
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class CfdiRelacionado
    {
        [XmlAttribute] public string UUID { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/4")]
    public class Parte
    {
        [XmlAttribute] public string ClaveProdServ { get; set; }
        /// <summary>
        /// Cantidad is a double here, not a decimal, so its text follows double formatting. A value
        /// of 2.50 is written as 2.5, whereas a decimal 2.50m elsewhere keeps 2.50.
        /// </summary>
        [XmlAttribute] public double Cantidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        public List<InformacionAduanera> InformacionAduanera { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }
}
