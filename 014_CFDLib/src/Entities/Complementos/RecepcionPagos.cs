/*
 * XmlSerializer classes for the payment-receipt complement. CLS_RecepcionPagos holds a version, a
 * CLS_Totales summary and a list of CLS_Pago, and each payment lists the related documents it
 * settles along with its tax blocks. Amounts at payment and document level are strings, so the
 * caller chooses their text form and a null value omits the attribute. CLS_Totales and the tax
 * lines use decimals, which are always written. Nothing here sums or cross-checks totals.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.Complementos.RecepcionPagos
{
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_RecepcionPagos
    {
        /// <summary>
        /// Written as a Pagos wrapper with one CLS_Pago element per payment.
        /// </summary>
        public List<CLS_Pago> Pagos { get; set; }
        [XmlAttribute] public string Version { get; set; }
        [XmlElement] public CLS_Totales Totales { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_Pago
    {
        /// <summary>
        /// FechaPago is a string, not a DateTime, so it goes out exactly as the caller formatted
        /// it.
        /// </summary>
        [XmlAttribute] public string FechaPago { get; set; }
        [XmlAttribute] public string FormaDePagoP { get; set; }
        [XmlAttribute] public string MonedaP { get; set; }
        [XmlAttribute] public string TipoCambioP { get; set; }
        /// <summary>
        /// Monto and TipoCambioP are strings, so their exact text, decimal places included, is
        /// whatever the caller supplies; no numeric check happens here.
        /// </summary>
        [XmlAttribute] public string Monto { get; set; }
        [XmlAttribute] public string NumOperacion { get; set; }
        [XmlAttribute] public string RfcEmisorCtaOrd { get; set; }
        [XmlAttribute] public string NomBancoOrdExt { get; set; }
        [XmlAttribute] public string CtaOrdenante { get; set; }
        [XmlAttribute] public string RfcEmisorCtaBen { get; set; }
        [XmlAttribute] public string CtaBeneficiario { get; set; }
        [XmlAttribute] public string TipoCadPago { get; set; }
        [XmlAttribute] public string CertPago { get; set; }
        [XmlAttribute] public string CadPago { get; set; }
        [XmlAttribute] public string SelloPago { get; set; }
        public List<CLS_DoctoRelacionado> Documentos { get; set; }
        /// <summary>
        /// A list of CLS_Impuestos, written as an Impuestos wrapper of CLS_Impuestos elements; null
        /// writes none.
        /// </summary>
        public List<CLS_Impuestos> Impuestos { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_DoctoRelacionado
    {
        [XmlAttribute] public string IdDocumento { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        [XmlAttribute] public string MonedaDR { get; set; }
        [XmlAttribute] public string TipoCambioDR { get; set; }
        [XmlAttribute] public string MetodoDePagoDR { get; set; }
        [XmlAttribute] public string NumParcialidad { get; set; }
        /// <summary>
        /// ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are plain strings, so nothing here ensures
        /// that the prior balance minus the amount paid equals the remaining balance, e.g. 1000 -
        /// 400 = 600.
        /// </summary>
        [XmlAttribute] public string ImpSaldoAnt { get; set; }
        [XmlAttribute] public string ImpPagado { get; set; }
        [XmlAttribute] public string ImpSaldoInsoluto { get; set; }
        [XmlAttribute] public string ObjetoImpDR { get; set; }
        /// <summary>
        /// Uses the global-qualified Cfd40 Impuestos type, so document-level taxes follow that
        /// type's layout and not CLS_Impuestos below.
        /// </summary>
        [XmlElement] public global::CFDLib.Entities.Cfd40.Impuestos ImpuestosDR { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_Impuestos
    {
        /// <summary>
        /// These totals are strings, while Importe on each CLS_Traslado and CLS_Retencion is a
        /// decimal; the totals are not computed from the lines.
        /// </summary>
        [XmlAttribute] public string TotalImpuestosRetenidos { get; set; }
        [XmlAttribute] public string TotalImpuestosTrasladados { get; set; }
        public List<CLS_Retencion> Retenciones { get; set; }
        public List<CLS_Traslado> Traslados { get; set; }
    }

    /// <summary>
    /// Has the same shape and name as the class in the PagoTerceros namespace, so code that imports
    /// both namespaces must qualify the name to avoid an ambiguous reference.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_Traslado
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Tasa { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Base { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_Retencion
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.sat.gob.mx/Pagos")]
    public class CLS_Totales
    {
        /// <summary>
        /// Every total is a decimal and always written, so an unused rate such as the 8 percent IVA
        /// pair appears as 0 unless set.
        /// </summary>
        [XmlAttribute] public decimal TotalRetencionesIVA { get; set; }
        [XmlAttribute] public decimal TotalRetencionesISR { get; set; }
        [XmlAttribute] public decimal TotalRetencionesIEPS { get; set; }
        [XmlAttribute] public decimal TotalTrasladosBaseIVA16 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosImpuestoIVA16 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosBaseIVA8 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosImpuestoIVA8 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosBaseIVA0 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosImpuestoIVA0 { get; set; }
        [XmlAttribute] public decimal TotalTrasladosBaseIVAExento { get; set; }
        [XmlAttribute] public decimal MontoTotalPagos { get; set; }
    }
}
