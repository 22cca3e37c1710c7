/*
 * Supports building a CFDI 4.0 document in two modes chosen by a GenerarCadena flag: when true,
 * attribute values go to AddToList and the XML writer is left alone; when false, elements and
 * attributes are written through the XmlTextWriter. It also counts the transport sections in a
 * Carta Porte 3.1 complement, and sends finished XML bytes to an external rules validator, turning
 * any reported message into an exception.
 */
using CFDLib.Entities.Cfd40;
using Ionic.Zip;
using System;
using System.Net.NetworkInformation;
using System.Xml;
using System.Xml.Schema;

namespace CFDLib
{
	public partial class CFD40
	{

        /// <summary>
        /// Counts the non-null transport sections out of four; for example, Autotransporte and
        /// TransporteAereo set gives 2. Complemento, CartaPorte31 and Mercancias must be non-null.
        /// </summary>
        int CantidadTransporte31(Comprobante comprobante)
        {
            int Contador = 0;

            if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte != null)
                Contador = Contador + 1;
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null)
                Contador = Contador + 1;
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null)
                Contador = Contador + 1;
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
                Contador = Contador + 1;

            return Contador;
        }
        internal void CfdiWriteAttribute(Boolean GenerarCadena, XmlTextWriter writer, string name, string value)
        {
            string Nombre, Valor;

            // Null or blank input becomes "", anything else is trimmed, so "  A1 " becomes "A1".
            Nombre = string.IsNullOrWhiteSpace(name) ? "" : name.Trim();
            Valor = string.IsNullOrWhiteSpace(value) ? "" : value.Trim();

            // In string mode the writer is never touched.
            if (GenerarCadena)
                AddToList(Valor);
            else
            {
                writer.WriteStartAttribute(Nombre);
                writer.WriteString(Valor);
                writer.WriteEndAttribute();
            }
        }

        internal void CfdiWriteStartElement(Boolean GenerarCadena, System.Xml.XmlTextWriter writer, string name)
        {
            if (!GenerarCadena && writer != null)
            {
                writer.WriteStartElement(name);
            }
        }

        internal void CfdiWriteEndElement(Boolean GenerarCadena, System.Xml.XmlTextWriter writer)
        {
            if (!GenerarCadena && writer != null)
            {
                writer.WriteEndElement();
            }
        }

        private void ValidarReglasCFDI(string Rfc, byte[] XMLbytes)
        {
            Authorization.ReglasCFDICredentials Cred = new Authorization.ReglasCFDICredentials();
            CfdiVal.Classes.CLS_ReglasCFDI t = new CfdiVal.Classes.CLS_ReglasCFDI(Cred.Username, Cred.Password);

            // Any non-blank result is the failure text; blank means the XML passed.
            string Resultado = t.ValidarXml(Rfc, XMLbytes);
            if (!string.IsNullOrWhiteSpace(Resultado))
            {
                throw new Exception(Resultado);
            }
        }
		
	}
}
