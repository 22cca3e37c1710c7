/*
 * Builds an electronic invoice record from a Comprobante. It first rejects an invoice dated on or
 * after the private key's expiry, then sets certificate, series and folio data on the Comprobante.
 * Next it checks mandatory fields and replaces special characters, and builds the original string
 * from the result. When configured, it signs that string with SHA-256 and renders the XML. The
 * validation and character passes must run before the string is built, because the string,
 * signature and XML all come from the adjusted Comprobante.
 */
namespace CFDLib
{
    using CFDLib.Bussines;
    using CFDLib.Entities;
    using CFDLib.Entities.Cfd33;
    using Cryptography.Components;
    using System;
    using System.Collections.Generic;

    public partial class CFD33
    {
        private CFDLib.FacturakCFDIService.Service m_FacturakCFDIService;
        private List<string> _fields;

        public CFD33()
        {
        }
        
        public CFDLib.Entities.CfdEntity GeneraFacturaEx(CFDLib.Entities.CertificadoEntity Certificado, CFDLib.Entities.FoliosEntity Folios, CFDLib.Entities.Cfd33.Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, bool EnProduccion)
        {
            // Uses a freshly constructed ConfiguracionEntity as the configuration.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity(), EnProduccion);
        }

        public CFDLib.Entities.CfdEntity GeneraFacturaEx(CFDLib.Entities.CertificadoEntity Certificado, CFDLib.Entities.FoliosEntity Folios, CFDLib.Entities.Cfd33.Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, CFDLib.Entities.ConfiguracionEntity Configuration, bool EnProduccion)
        {
            Cryptography.Components.FirebirdCryptography FirebirdCrypto;
            CFDLib.Bussines.FacturaHandler facturaHandler = new CFDLib.Bussines.FacturaHandler();
            CFDLib.Entities.CfdEntity cfd = new CFDLib.Entities.CfdEntity();
            FirebirdCrypto = new Cryptography.Components.FirebirdCryptography();
            FirebirdCrypto.PrivateKeySize = Certificado.PrivateKeyLength;

            DateTime fechaExpiracion = FirebirdCrypto.GetDateOfExpiry(PrivateKeyPath);
            // Equality counts as expired, so an invoice dated exactly at the expiry instant is
            // rejected.
            if (Comprobante.Fecha >= fechaExpiracion)
                throw new Exception("Certificado Expiro");

            // Actualiza datos del certificado para el CFD
            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            Comprobante.Folio = Folios.NextFolio.ToString();
            // A date whose time is exactly 00:00:00 keeps its day but takes the current clock
            // time; a clock at 14:05:09 gives that day at 14:05:09.
            if (Comprobante.Fecha.Hour == 0) {
                if (Comprobante.Fecha.Minute == 0) {
                    if (Comprobante.Fecha.Second == 0) {
                        Comprobante.Fecha = new System.DateTime(Comprobante.Fecha.Year, Comprobante.Fecha.Month, Comprobante.Fecha.Day, System.DateTime.Now.Hour, System.DateTime.Now.Minute, System.DateTime.Now.Second);
                    }
                }
            }
            cfd.Version = Comprobante.Version;
            cfd.NoCertificado = Comprobante.NoCertificado;
            cfd.Serie = Comprobante.Serie;
            // Stores the numeric NextFolio, while Comprobante.Folio above holds its string form;
            // nothing here advances the folio.
            cfd.Folio = Folios.NextFolio;

            // Genera la cadena Original y el Sello
            // 1. Checar que campos son mandatorios no obstante que este en blanco.
            VerificarCamposMandatorios(Comprobante, Configuration);
            Comprobante = VerificaCaracteresEspeciales(Comprobante, Configuration);       // Reemplazar caracteres especiales
            if (!EnProduccion)
            {
                // The test marker is appended before the original string is built, so it appears
                // in the string, the signature and the XML.
                Comprobante.Emisor.Nombre+= " _____PRUEBA_____";
                Comprobante.Receptor.Nombre+= " _____PRUEBA_____";
            }
            // 2. Generar cadena
            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            cfd.CadenaOriginal = Comprobante.CadenaOriginal;
            // With sealing off, cfd.Sello is never assigned here.
            if (Configuration.SellarComprobante)
            {
                Comprobante.Sello = FirebirdCrypto.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
                cfd.Sello = Comprobante.Sello;
            }
            // Genera XML para CFD
            cfd.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            // A null or empty path skips writing the file, and CFDXML is not set.
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                facturaHandler.GrabarArchivoXml(XmlFilePath, cfd.Xml);
                cfd.CFDXML = facturaHandler.GetArchivoXmlEx(cfd.Xml);
                // Drops any text before the first '<'. An index of 0 or -1 (no '<') leaves the
                // string unchanged.
                int num1 = cfd.CFDXML.IndexOf("<");
                if (num1 > 0)
                {
                    cfd.CFDXML = cfd.CFDXML.Substring(num1, cfd.CFDXML.Length - num1);
                }
            }
            return cfd;
        }
    }

}
