using System.Xml;

namespace CFDLib
{
    // CFD33's Carta Porte writers use CFD40's Cfdi* helpers and CantidadTransporte20; a CFD40 that
    // shares this instance's _fields makes them add the original-string values to CFD33's list.
    public partial class CFD33
    {
        private CFD40 CfdiWriter() { return new CFD40 { _fields = _fields }; }
        void CfdiWriteAttribute(bool GenerarCadena, XmlTextWriter writer, string name, string value) { CfdiWriter().CfdiWriteAttribute(GenerarCadena, writer, name, value); }
        void CfdiWriteStartElement(bool GenerarCadena, XmlTextWriter writer, string name) { CfdiWriter().CfdiWriteStartElement(GenerarCadena, writer, name); }
        void CfdiWriteEndElement(bool GenerarCadena, XmlTextWriter writer) { CfdiWriter().CfdiWriteEndElement(GenerarCadena, writer); }
        int CantidadTransporte20(Entities.Cfd33.Comprobante comprobante) { return CfdiWriter().CantidadTransporte20(comprobante); }
    }
}
