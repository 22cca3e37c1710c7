/*
 * Helpers that let one walk over a CFDI either write XML or build a chain of values, chosen by the
 * GenerarCadena flag. In chain mode, attribute values go to AddToList and the element calls do
 * nothing. In write mode, everything goes to the XmlTextWriter. A separate method sends finished
 * XML bytes to an external rule validator and counts the transport nodes of a CartaPorte30
 * complement.
 */
using System;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Xml;
using System.Xml.Schema;
using Ionic.Zip;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Cfd33.TimbreFiscalDigital;
using Evrera.Services.v2_2.FacturarCfd;
using BouncyCastle = Org.BouncyCastle;
using static Evrera.Services.v2_2.FacturarCfd.FacturarCfdClient;
using System.Xml.XPath;
using static CFDLib.CFD40;
using CFDLib.Authorization;


namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Counts the transport nodes present under Mercancias, from zero to four; a complement
        /// with only Autotransporte gives 1. Complemento, CartaPorte30 and Mercancias must be
        /// non-null, or a NullReferenceException is thrown.
        /// </summary>
        int CantidadTransporte30(Comprobante comprobante)
        {
            int numTransportes = 0;

            if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null)
            {
                numTransportes++;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null)
            {
                numTransportes++;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
            {
                numTransportes++;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
            {
                numTransportes++;
            }
            return numTransportes;
        }
        private void CfdiWriteAttribute(bool GenerarCadena, XmlTextWriter writer, string name, string value)
        {
            string n = string.IsNullOrWhiteSpace(name) ? "" : name.Trim();
            // A null or whitespace value becomes an empty string, and any other value is trimmed,
            // so " ABC " becomes "ABC".
            string v = string.IsNullOrWhiteSpace(value) ? "" : value.Trim();

            // In chain mode only the value is kept, and the name and writer are not used.
            if (GenerarCadena)
            {
                AddToList(v);
            }

            else
            {
                writer.WriteStartAttribute(n);
                writer.WriteString(v);
                writer.WriteEndAttribute();
            }
        }

        private void CfdiWriteStartElement(bool GenerarCadena, XmlTextWriter writer, string name)
        {
            if (!GenerarCadena && writer != null)
            {
                writer.WriteStartElement(name);
            }
        }

        private void CfdiWriteEndElement(bool GenerarCadena, XmlTextWriter writer)
        {
            if (!GenerarCadena && writer != null)
            {
                writer.WriteEndElement();
            }
        }

        private void ValidarReglasCFDI(string Rfc, byte[] XMLbytes)
        {
            ReglasCFDICredentials cedentialesReglasCFDI = new ReglasCFDICredentials();
            CfdiVal.Classes.CLS_ReglasCFDI reglasCFDI = new CfdiVal.Classes.CLS_ReglasCFDI(cedentialesReglasCFDI.Username, cedentialesReglasCFDI.Password);
            string Respuesta = reglasCFDI.ValidarXml(Rfc, XMLbytes);
            // A blank response means the XML passed, and any other text is thrown as a plain
            // Exception carrying that message.
            if (!string.IsNullOrWhiteSpace(Respuesta))
            {
                throw new Exception(Respuesta);
            }
        }
    }
}
