// Stands in for CFDlibSerializer.Entities.Cfd40.ComprobanteImpuestosRetencion (a CFDI 4.0 withheld tax of the voucher).
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd40
{
    public class ComprobanteImpuestosRetencion
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }
}
