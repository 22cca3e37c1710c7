/*
 * Builds an invoice record from a Comprobante and returns the results as a CfdEntity. The private
 * key's expiry date is checked against the invoice date first. Certificate and folio data are then
 * copied onto the Comprobante, the fields are validated and cleaned, the original string is built
 * and optionally signed with SHA-256, and the XML is generated. The XML is written to disk only
 * when a file path is given.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.ServiceModel;
using CFDLib.Entities;
using Cryptography.Components;
using CFDLib.Enums;
using CFDLib.Entities.Cfd4Complementos;
using CFDLib.Bussines;
using CFDLib.Entities.WEsqueletos;
using ProvLib;
using CFDLib.Entities.Cfd33;
using Cryptography.Entities;
using CFDLib.REPSE;
using CFDLib.FacturakCFDIService;

namespace CFDLib
{
    public partial class CFD33
    {
        #region Atributos
        private FacturakCFDIService.Service m_FacturakCFDIService;
        private List<string> _fields;
        #endregion

        #region Constructores
        public CFD33() { }
        #endregion

        #region Metodos Publicos
        
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, bool EnProduccion)
        {
            // Passes a freshly constructed ConfiguracionEntity, so that type's defaults decide the
            // decimals, sealing and validation.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity(), EnProduccion);
        }

        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, bool EnProduccion)
        {
            FirebirdCryptography	c;
			FacturaHandler        	f;
			CfdEntity             	cx;
			DateTime              	dt;

			f = new FacturaHandler();
            cx = new CfdEntity();
            c = new FirebirdCryptography
            {
                PrivateKeySize = Certificado.PrivateKeyLength,
            };
            dt = c.GetDateOfExpiry(PrivateKeyPath);
            // Any Fecha equal to or later than the key's expiry date is rejected, and this check
            // uses Fecha before the time of day is filled in.
            if (Comprobante.Fecha >= dt)
            {
                throw new Exception("Certificado Expiro");
            }

            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            Comprobante.Folio = Folios.NextFolio.ToString();

            // A Fecha of exactly midnight is treated as having no time. For example, 00:00:00 with
            // the clock at 14:05:09 becomes the same day at 14:05:09.
            if (Comprobante.Fecha.Hour == 0 && Comprobante.Fecha.Minute == 0 && Comprobante.Fecha.Second == 0)
                Comprobante.Fecha = new DateTime(Comprobante.Fecha.Year, Comprobante.Fecha.Month, Comprobante.Fecha.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);

            cx.Version = Comprobante.Version;
            cx.NoCertificado = Comprobante.NoCertificado;
            cx.Serie = Comprobante.Serie;
            cx.Folio = Folios.NextFolio;
            VerificarCamposMandatorios(Comprobante, Configuration);
            // Both checks run before the original string is built, so the signature covers the
            // cleaned values.
            Comprobante = VerificaCaracteresEspeciales(Comprobante, Configuration);
            // The test marker is added before the original string is built, so it becomes part of
            // the signed string.
            if (!EnProduccion)
            {
                Comprobante.Emisor.Nombre = Comprobante.Emisor.Nombre + " _____PRUEBA_____";
                Comprobante.Receptor.Nombre = Comprobante.Receptor.Nombre + " _____PRUEBA_____";
            }
            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            cx.CadenaOriginal = Comprobante.CadenaOriginal;
            if (Configuration.SellarComprobante)
            {
                Comprobante.Sello = c.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
                cx.Sello = Comprobante.Sello;
            }
            cx.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            // If the path is empty, nothing is written and CFDXML stays unset.
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                f.GrabarArchivoXml(XmlFilePath, cx.Xml);
                cx.CFDXML = f.GetArchivoXmlEx(cx.Xml);
                // Removes any characters before the first '<'. A px of 0 or -1 leaves the string
                // unchanged.
                int px = cx.CFDXML.IndexOf("<");
                if(px > 0)
                {
                    cx.CFDXML = cx.CFDXML.Substring(px, cx.CFDXML.Length - px);
                }
            }
            return cx;
        }
		#endregion
	}
}
