// Stands in for CFDlibSerializer.Serializer.V40 (reads a CFDI 4.0 document into Entities.Cfd40.Comprobante).
using System.IO;
using System.Xml.Serialization;
using CFDlibSerializer.Entities.Cfd40;

namespace CFDlibSerializer.Serializer
{
    public static class V40
    {
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(Comprobante));

        public static Comprobante Deserialize(string xml)
        {
            using (var reader = new StringReader(xml))
                return (Comprobante)serializer.Deserialize(reader);
        }

        public static Comprobante DeserializeFromFile(string fileName)
        {
            return Deserialize(File.ReadAllText(fileName));
        }
    }
}
