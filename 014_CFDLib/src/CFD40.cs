/*
 * Builds a version 4.0 invoice (comprobante) and returns its pieces in a CfdEntity. It first
 * rejects a comprobante dated at or after the key's expiry. It then stamps certificate, serie and
 * folio data onto the comprobante and checks and cleans its fields. Next it builds the original
 * chain and, when configured, seals it with the private key. Finally it produces the XML and, if a
 * path is given, saves it and reads it back.
 */
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using System.Web.Services;
using System.Xml;

namespace CFDLib
{
    //para Version 4.0
    public partial class CFD40
    {
        private CFDLib.DalvatixCFDIService.Service m_DalvatixCFDIService;
        internal List<String> _fields;

        public CFD40()
        {

        }

        public CFDLib.Entities.CfdEntity GeneraFacturaEx(CFDLib.Entities.CertificadoEntity Certificado, CFDLib.Entities.FoliosEntity Folios, CFDLib.Entities.Cfd40.Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, Boolean EnProduccion)
        {
            // Delegates with a fresh ConfiguracionEntity, so every configuration option keeps its
            // default value.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity(), EnProduccion);
        }
        public CFDLib.Entities.CfdEntity GeneraFacturaEx(CFDLib.Entities.CertificadoEntity Certificado, CFDLib.Entities.FoliosEntity Folios, CFDLib.Entities.Cfd40.Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration, Boolean EnProduccion)
        {
            Cryptography.Components.FirebirdCryptography m_Cryptography;
            CFDLib.Bussines.FacturaHandler m_FacturaHandler = new FacturaHandler();

            CFDLib.Entities.CfdEntity res = new CFDLib.Entities.CfdEntity();

            m_Cryptography = new Cryptography.Components.FirebirdCryptography();
            m_Cryptography.PrivateKeySize = Certificado.PrivateKeyLength;

            DateTime expiry = m_Cryptography.GetDateOfExpiry(PrivateKeyPath);

            // The check uses Fecha before the missing time is filled in, and a Fecha exactly equal
            // to the expiry is rejected too.
            if (Comprobante.Fecha >= expiry)
            {
                throw new Exception("Certificado Expiro");
            }

            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            Comprobante.Folio = Folios.NextFolio.ToString();

            //Si la fecha no trae hora se asigna la hora actual
            if (Comprobante.Fecha.Hour == 0 && Comprobante.Fecha.Minute == 0 && Comprobante.Fecha.Second == 0)
            {
                Comprobante.Fecha = new DateTime(
                    Comprobante.Fecha.Year, Comprobante.Fecha.Month, Comprobante.Fecha.Day,
                    DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
            }

            res.Version = Comprobante.Version;
            res.NoCertificado = Comprobante.NoCertificado;
            res.Serie = Comprobante.Serie;
            res.Folio = Folios.NextFolio;

            // Order matters: the chain is built from the cleaned comprobante, so the seal and the
            // XML both use the same sanitised values.
            VerificarCamposMandatorios(Comprobante, Configuration);
            Comprobante = VerificaCaracteresEspeciales(Comprobante, Configuration);

            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration);

            res.CadenaOriginal = Comprobante.CadenaOriginal;

            if (Configuration.SellarComprobante == true)
            {
                // The seal is an SHA-256 signature of the original chain, made with the key at
                // PrivateKeyPath; otherwise Sello stays unset.
                Comprobante.Sello = m_Cryptography.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
                res.Sello = Comprobante.Sello;
            }

            // The XML is generated after sealing so that it can carry the Sello.
            res.Xml = GeneraArchivoXml(Comprobante, Configuration);

            //guardamos el archivo xml
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                m_FacturaHandler.GrabarArchivoXml(XmlFilePath, res.Xml);

                res.CFDXML = m_FacturaHandler.GetArchivoXmlEx(res.Xml);

                // Drops any text before the first '<'; if '<' is at index 0 or missing (-1),
                // CFDXML stays unchanged.
                int n = res.CFDXML.IndexOf("<");
                if (n > 0)
                {
                    res.CFDXML = res.CFDXML.Substring(n, res.CFDXML.Length - n);
                }
            }

            return res;
        }


    }
}
