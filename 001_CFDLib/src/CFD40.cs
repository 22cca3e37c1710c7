/*
 * Part of the CFD40 class. It counts the transport modes declared in a Carta Porte 2.0 complement,
 * and routes CFDI output either to an XML writer or, when GenerarCadena is true, to value-only
 * accumulation through AddToList. It also checks a finished XML against a remote rules service,
 * which throws on any reported problem.
 */
using Authorization;
using BouncyCastle.Asn1.X509.SigI;
using CFDLib.AdministradorValidacion;
using CFDLib.Entities.Cfd33;
using CFDLib.Utilities;
using CfdiPagos;
using CfdiPagos.Entities;
using CfdiVal.Classes;
using ClienteCertSAT;
using ClosedXML.Excel;
using Ionic.Zip;
using iTextSharp.text;
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.codec;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Digests;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.OpenSsl;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Evrera.PAC6;
using Evrera.PAC6.CFDiv3_3;
using System;
using System.Drawing.Imaging;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using Telerik.WinControls.UI;
using CFDLib.Entities.General;
using Cfdi.Entities;
using Cfdi;
using CFDLib.WSGeneric;
using DevExpress.XtraReports.UI;
using System.Security.Policy;
using RazorEngine;
using RazorEngine.Templating;
using CFDLib.Entities.cfi;
using CFDLib.Entities.cfi.CFDiTipos;
using CFDLib.Entities.Cfd;
using CFDLib.Entities.Cfd33Complements.CartaPorte.Ingreso;
using CFDLib.Classes;
using System.Security.Principal;
using CartaPorteFFaLP.Entities.CartaPorte;
using CartaPorteFFaLP.Entities.CartaPorte20;
using CartaPorteFFaLP.Validacion.Classes;
using CartaPorteFFaLP.Validacion;
using CFDUtilities;
using CFDLib.LANGUAGE;
using System.Runtime.Serialization.Formatters.Soap;
using System.Numerics;
using CartaPorteFFaLP.Entities.CartaPorte31;
using CFDLib.Entities.Cfd33Complements.CartaPorte.Ingreso.CartaPorteNomina12;

namespace CFDLib
{
    public partial class CFD40 : CFD33
    {

        #region Carta Parte 2.0
        /// <summary>
        /// Each of the four transport branches that is non-null adds one, so a complement with
        /// Autotransporte and TransporteAereo set returns 2. Complemento, CartaPorte20 and
        /// Mercancias must be non-null before the call, or the first access throws.
        /// </summary>
        private int CantidadTransporte20(CFDLib.Entities.Cfd33.Comprobante comprobante)
        {
            int cantidad = 0;
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
            {
                cantidad += 1;
            }
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
            {
                cantidad += 1;
            }
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
            {
                cantidad += 1;
            }
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                cantidad += 1;
            }
            return cantidad;
        }
        #endregion

        private void CfdiWriteAttribute(bool GenerarCadena, XmlTextWriter writer, string name, string value)
        {
            // A null or whitespace name or value becomes an empty string, and anything else is
            // trimmed, so " ABC " becomes "ABC".
            var _name = string.IsNullOrWhiteSpace(name) ? "" : name.Trim();
            var _value = string.IsNullOrWhiteSpace(value) ? "" : value.Trim();
            // In chain mode only the value is recorded, in call order, and the writer is never
            // touched, so it may be null there. In XML mode the writer must be non-null, and an
            // empty value is still written as name="".
            if (GenerarCadena)
            {
                AddToList(_value);
                return;
            }
            writer.WriteStartAttribute(_name);
            writer.WriteString(_value);
            writer.WriteEndAttribute();
        }
        private void CfdiWriteStartElement(bool GenerarCadena, XmlTextWriter writer, string name)
        {
            // Both element helpers do nothing in chain mode or with a null writer. When writing,
            // start and end calls must still come in matching pairs to keep the nesting valid.
            if (GenerarCadena == false && writer != null)
            {
                writer.WriteStartElement(name);
            }
        }
        private void CfdiWriteEndElement(bool GenerarCadena, XmlTextWriter writer)
        {
            if (GenerarCadena == false && writer != null)
            {
                writer.WriteEndElement();
            }
        }

        #region ValidarCfdiSAT
        private void ValidarReglasCFDI(string Rfc, byte[] XMLbytes)
        {
            ReglasCFDICredentials credenciales = new ReglasCFDICredentials();
            CLS_ReglasCFDI servicio = new CLS_ReglasCFDI(credenciales.Username, credenciales.Password);
            string resultado = servicio.ValidarXml(Rfc, XMLbytes);
            // A null or whitespace reply means the XML passed. Any other text becomes the
            // exception message, which stops the caller.
            if (!string.IsNullOrWhiteSpace(resultado))
            {
                throw new System.Exception(resultado);
            }
        }
        #endregion
    }
}
