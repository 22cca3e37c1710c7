/*
 * Helpers for the partial class CFD40. CfdiWrite methods either emit XML attributes and elements
 * or, when GenerarCadena is true, only collect attribute values through AddToList.
 * CantidadTransporte20 counts the transport modes present in a CartaPorte 2.0 complement.
 * ValidarReglasCFDI checks the XML bytes with an external rules service.
 */
using CFDLib.Authorization;
using CFDLib.Catalogos;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CfdiVal.Classes;
using System;
using System.Web.UI;
using System.Xml;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Counts how many of the four transport sections are non-null, so the result is 0 to 4;
        /// for example, Autotransporte and TransporteAereo set gives 2. Complemento, CartaPorte20
        /// and Mercancias must be non-null.
        /// </summary>
        private int CantidadTransporte20(Entities.Cfd33.Comprobante comprobante)
        {
            int e = 0;

            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null) e += 1;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null) e += 1;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null) e += 1;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null) e += 1;

            return e;
        }

        #region Cfdi Write
        /// <summary>
        /// In string mode the name is ignored and only the trimmed value is collected. Blank values
        /// become "".
        /// </summary>
        private void CfdiWriteAttribute(bool GenerarCadena, XmlTextWriter writer, string name, string value)
        {
            string strName = string.IsNullOrWhiteSpace(name) ? "" : name.Trim();
            string strValue = string.IsNullOrWhiteSpace(value) ? "" : value.Trim();

            if (GenerarCadena)
            {
                AddToList(strValue);
            }
            else
            {
                writer.WriteStartAttribute(strName);
                writer.WriteString(strValue);
                writer.WriteEndAttribute();
            }
        }
        /// <summary>
        /// Start and end calls are skipped together in string mode or with a null writer, so
        /// callers must keep them paired.
        /// </summary>
        private void CfdiWriteStartElement(bool GenerarCadena, XmlTextWriter writer, string name)
        {
            if (!GenerarCadena && writer != null)
                writer.WriteStartElement(name);
        }
        private void CfdiWriteEndElement(bool GenerarCadena, XmlTextWriter writer)
        {
            if (!GenerarCadena && writer != null)
                writer.WriteEndElement();
        }
        #endregion
        /// <summary>
        /// Any non-blank message from the service is thrown as an Exception; a blank message means
        /// the XML passed.
        /// </summary>
        private void ValidarReglasCFDI(string Rfc, byte[] XMLbytes)
        {
            var credAlverix = new ReglasCFDICredentials();
            var oServicioCtrlArchivos = new CLS_ReglasCFDI(credAlverix.Username, credAlverix.Password);
            var mensajeError = oServicioCtrlArchivos.ValidarXml(Rfc,XMLbytes);
            if (!string.IsNullOrWhiteSpace(mensajeError))
                throw new Exception(mensajeError);
        }
    }
}
