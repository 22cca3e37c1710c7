// Stands in for CFDlibSerializer.Entities.Cfd40.ComprobanteImpuestos (CFDI 4.0 tax totals).
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd40
{
    public class ComprobanteImpuestos
    {
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTrasladados { get; set; }
        [XmlArrayItem("Retencion")] public ComprobanteImpuestosRetencion[] Retenciones { get; set; }
        [XmlArrayItem("Traslado")] public ComprobanteImpuestosTraslado[] Traslados { get; set; }
    }
}
