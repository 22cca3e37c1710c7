// Stands in for CFDlibSerializer.Entities.Cfd40.ComprobanteComplemento (the complements kept as raw XML elements).
using System.Xml;
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd40
{
    public class ComprobanteComplemento
    {
        [XmlAnyElement] public XmlElement[] Any { get; set; }
    }
}
