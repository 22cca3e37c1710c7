/*
 * Describes the XML shape of a version 3.3 comprobante for XmlSerializer, with Comprobante as the
 * root and every other class reached through its properties: issuer, receiver, line items, taxes,
 * related documents, a retail complement, and a Complemento that points into other CFDLib
 * namespaces. The classes only hold data, and the Xml* attributes drive all reading and writing.
 * Scalar properties become unqualified attributes and object properties become child elements in
 * the cfd/3 namespace. Null references are left out of the output. Value-type properties have no
 * Specified companion, so they are always written, and an unset Descuento appears as 0.
 * IsCancelled and CadenaOriginal are XmlIgnore and exist only in memory.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Cfd33
{
    /// <summary>
    /// [Serializable] serves runtime formatters only. XmlSerializer uses the public properties and
    /// their Xml* attributes, and a serializer built for this type reaches every class below
    /// through them.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Comprobante
    {
        /// <summary>
        /// No Order is set, so child elements are written in property order, normally declaration
        /// order. Conceptos, Complemento and ComplementoDetallista therefore come before
        /// CfdiRelacionados, Emisor, Receptor and Impuestos, and moving a property moves its
        /// element. All attributes go on the start tag whatever their position among the elements.
        /// </summary>
        [XmlElement] public Conceptos Conceptos { get; set; }
        [XmlElement] public Complemento Complemento { get; set; }
        [XmlElement] public ComplementoDetallista ComplementoDetallista { get; set; }
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        /// <summary>
        /// Written in xs:dateTime form, and the DateTimeKind decides the suffix: a Local value gets
        /// an offset such as -06:00, a Utc value gets Z, and an Unspecified value gets none.
        /// Nonzero fractional seconds are kept in the text.
        /// </summary>
        [XmlAttribute] public DateTime Fecha { get; set; }
        [XmlAttribute] public string Sello { get; set; }
        [XmlAttribute] public string MetodoPago { get; set; }
        [XmlAttribute] public string TipoDeComprobante { get; set; }
        [XmlAttribute] public string FormaPago { get; set; }
        [XmlAttribute] public string NoCertificado { get; set; }
        [XmlAttribute] public string Certificado { get; set; }
        [XmlAttribute] public string CondicionesDePago { get; set; }
        /// <summary>
        /// Decimal text keeps the value's scale: 100m is written as 100 and 100.00m as 100.00. Any
        /// fixed number of places has to be applied to the value before serialization.
        /// </summary>
        [XmlAttribute] public decimal SubTotal { get; set; }
        /// <summary>
        /// There is no DescuentoSpecified or ShouldSerializeDescuento member, so Descuento="0" is
        /// written even when no discount was set. TipoCambio behaves the same way.
        /// </summary>
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public decimal TipoCambio { get; set; }
        [XmlAttribute] public decimal Total { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        [XmlAttribute] public string Confirmacion { get; set; }
        [XmlElement] public CfdiRelacionados CfdiRelacionados { get; set; }
        [XmlElement] public Emisor Emisor { get; set; }
        [XmlElement] public Receptor Receptor { get; set; }
        [XmlElement] public Impuestos Impuestos { get; set; }
        /// <summary>
        /// XmlIgnore keeps these two properties out of both writing and reading. A freshly
        /// deserialized Comprobante has IsCancelled false and CadenaOriginal null until a caller
        /// sets them.
        /// </summary>
        [XmlIgnore] public bool IsCancelled { get; set; }
        [XmlIgnore] public string CadenaOriginal { get; set; }
    }

    /// <summary>
    /// Each string attribute left null is omitted from the element rather than written empty.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Emisor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Receptor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Conceptos
    {
        /// <summary>
        /// With no [XmlElement], XmlSerializer treats the list as a wrapper element named Concepto
        /// holding one child per item, each named after the item type. A null list writes nothing,
        /// and an empty list writes an empty wrapper.
        /// </summary>
        public List<Concepto> Concepto { get; set; }
    }

    /// <summary>
    /// One line item. Importe is stored exactly as assigned; nothing here computes it from Cantidad
    /// and ValorUnitario, so 3 × 10.50 gives 31.50 only if the caller sets it.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Concepto
    {
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        /// <summary>
        /// The same Impuestos class serves both this line item and Comprobante.Impuestos, so a
        /// change to it changes both levels.
        /// </summary>
        [XmlElement] public Impuestos Impuestos { get; set; }
        /// <summary>
        /// Like Parte below, a list without [XmlElement], written as a wrapper element named after
        /// the property with one child per entry.
        /// </summary>
        public List<InformacionAduanera> InformacionAduanera { get; set; }
        [XmlElement] public CuentaPredial CuentaPredial { get; set; }
        [XmlElement] public ComplementoConcepto ComplementoConcepto { get; set; }
        public List<Parte> Parte { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Impuestos
    {
        /// <summary>
        /// Both totals are decimals without a Specified flag. A section holding only transfers
        /// still writes TotalImpuestosRetenidos="0".
        /// </summary>
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTraslados { get; set; }
        [XmlElement] public Traslados Traslados { get; set; }
        [XmlElement] public Retenciones Retenciones { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Traslados
    {
        /// <summary>
        /// Again a wrapper list, so a transfer appears as Traslados, then a Traslado wrapper, then
        /// one child per entry.
        /// </summary>
        public List<Traslado> Traslado { get; set; }
    }

    /// <summary>
    /// Traslado and Retencion have the same five members but stay separate classes. Each keeps its
    /// own XML type name and cannot be assigned to the other's list.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Traslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Retenciones
    {
        public List<Retencion> Retencion { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Retencion
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class CfdiRelacionados
    {
        [XmlAttribute] public string TipoRelacion { get; set; }
        /// <summary>
        /// TipoRelacion goes on this element's start tag, and the UUID entries are written as a
        /// wrapper list beneath it.
        /// </summary>
        public List<CfdiRelacionado> CfdiRelacionado { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class CfdiRelacionado
    {
        [XmlAttribute] public string UUID { get; set; }
    }

    /// <summary>
    /// The global:: prefix resolves each complement type from the root namespace, not against names
    /// inside CFDLib.Entities.Cfd33. [XmlElement] without a name uses the property name, so the
    /// four carta porte properties write elements named CartaPorte, CartaPorte20, CartaPorte30 and
    /// CartaPorte31.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Complemento
    {
        [XmlElement] public global::CFDLib.Entities.ImpuestosLocalesEntity ImpuestosLocales { get; set; }
        /// <summary>
        /// The list properties here (nómina, comercio exterior, INE, servicios parciales) have no
        /// [XmlElement]. Each becomes a wrapper element named after the property, with one child
        /// per item.
        /// </summary>
        public List<global::CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaEntity12 { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos RecepcionPagos { get; set; }
        public List<global::CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity> ComercioExterior { get; set; }
        public List<global::CFDLib.Entities.INEConstruccion.CLS_INEEntity> INEConstruccion { get; set; }
        [XmlElement] public global::CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity NotariosPublicos { get; set; }
        public List<global::CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity> ServiciosParciales { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.VentaVehiculosEntity VentaVehiculos { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.VehiculoUsadoEntity VehiculoUsado { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.CLS_LeyendasFiscales LeyendasFiscales { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.CartaPorte.CartaPorte CartaPorte { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.CartaPorte20.CartaPorte CartaPorte20 { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.CartaPorte30.CartaPorte CartaPorte30 { get; set; }
        [XmlElement] public global::CFDLib.Entities.Complementos.CartaPorte31.CartaPorte CartaPorte31 { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class ComplementoConcepto
    {
        /// <summary>
        /// The only per-item complement this class exposes, written as a PorCuentadeTerceros child
        /// when not null.
        /// </summary>
        [XmlElement] public global::CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros PorCuentadeTerceros { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class CuentaPredial
    {
        [XmlAttribute] public string Numero { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class InformacionAduanera
    {
        [XmlAttribute] public string NumeroPedimento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class Parte
    {
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        public List<InformacionAduanera> InformacionAduanera { get; set; }
    }

    /// <summary>
    /// No names are given, so the attribute names keep the lower camel case of the properties.
    /// referenceDate follows the same xs:dateTime rules as Comprobante.Fecha, and both amounts are
    /// always written.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/cfd/3")]
    public class ComplementoDetallista
    {
        [XmlAttribute] public string documentStructureVersion { get; set; }
        [XmlAttribute] public string referenceIdentification { get; set; }
        [XmlAttribute] public DateTime referenceDate { get; set; }
        [XmlAttribute] public string glnBuyer { get; set; }
        [XmlAttribute] public string glnOfSeller { get; set; }
        [XmlAttribute] public string alternatePartyIdentification { get; set; }
        [XmlAttribute] public decimal amountTotalAmount { get; set; }
        [XmlAttribute] public string specialServicesTypeOfTotalAllowanceCharge { get; set; }
        [XmlAttribute] public decimal amountOfTotalAllowanceCharge { get; set; }
    }
}
