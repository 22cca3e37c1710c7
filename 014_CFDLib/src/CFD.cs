using System;
using System.Web;
using System.IO;
using System.Xml;
using CFDLib.Entities;
using CFDLib.Bussines;

using Cryptography.Components;

namespace CFDLib
{
    /// <summary>
    /// Builds, seals and optionally writes invoice XML from entity data.
    /// </summary>
    public class CFD
    {
        #region Constructors

        public CFD()
        {
        }

        #endregion Constructors

        #region Public methods

        /// <summary>
        /// The GeneraFactura methos allows to create a CFD to be sent to the SAT
        /// </summary>
        /// <param name="Certificado">The information of the Certificate to be used</param>
        /// <param name="Folios">The folio information to be used</param>
        /// <param name="Comprobante">The CFD information</param>
        /// <param name="PrivateKeyPath">Path of the file with the Private key</param>
        /// <param name="XmlFilePath">Path were the CFD file will be registered</param>
        /// <returns>A CFDEntity with the Xml Document and the String for the original string</returns>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado,
                                           FoliosEntity Folios,
                                           ComprobanteEntity Comprobante,
                                           string PrivateKeyPath,
                                           string XmlFilePath)
        {
            // Uses a default ConfiguracionEntity.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity());
        }

        /// <summary>
        /// The GeneraFactura methos allows to create a CFD to be sent to the SAT
        /// </summary>
        /// <param name="Certificado">The information of the Certificate to be used</param>
        /// <param name="Folios">The folio information to be used</param>
        /// <param name="Comprobante">The CFD information</param>
        /// <param name="PrivateKeyPath">Path of the file with the Private key</param>
        /// <param name="XmlFilePath">Path were the CFD file will be registered</param>
        /// <param name="Configuration">Configuration to use while Generating the CFD</param>
        /// <returns>A CFDEntity with the Xml Document and the String for the original string</returns>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado,
                                            FoliosEntity Folios,
                                            ComprobanteEntity Comprobante,
                                            string PrivateKeyPath,
                                            string XmlFilePath,
                                            ConfiguracionEntity Configuration)
        {
            try
            {

                FacturaHandler Objeto = new FacturaHandler();
                CfdEntity CFD = new CfdEntity();
                FirebirdCryptography fc = new FirebirdCryptography();

                DateTime fechaVigencia = fc.GetDateOfExpiry(PrivateKeyPath);

                // Expiry is compared with the invoice date, not the current time, so a back-dated
                // invoice can still be sealed with a key that has since expired.
                if (Comprobante.Fecha >= fechaVigencia) {
                    throw new Exception("Certificado Expiro");
                }

                // Certificate and folio data must be copied into Comprobante before the original
                // chain is built, because GeneraCadena reads from Comprobante.
                Comprobante.NoCertificado = Certificado.SerialNumber;
                Comprobante.Certificado = Certificado.Data;
                Comprobante.Serie = Folios.Serie;
                Comprobante.Folio = Folios.NextFolio;
                Comprobante.NoAprobacion = Folios.ApprovalNumber;
                Comprobante.AnoAprobacion = Folios.ApprovalYear;

                CFD.Version = Comprobante.Version;
                CFD.NoCertificado = Comprobante.NoCertificado;
                CFD.Serie = Comprobante.Serie;
                CFD.Folio = Folios.NextFolio;
                CFD.ApprovalNumber = Comprobante.NoAprobacion;
                CFD.ApprovalYear = Comprobante.AnoAprobacion;


                Objeto.VerificarCamposMandatorios(Comprobante, Configuration);
                // Characters are cleaned before the chain is built, so the chain and the XML use
                // the same text.
                Comprobante = Objeto.VerificaCaracteresEspeciales(Comprobante, Configuration);
                Comprobante.CadenaOriginal = Objeto.GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
                CFD.CadenaOriginal = Comprobante.CadenaOriginal;
                if (Configuration.SellarComprobante)
                {

                    // Invoices dated 2011 or later are sealed with EncryptDataSHA1, and earlier
                    // dates with EncryptData.
                    if (Comprobante.Fecha.Year >= 2011)
                    {
                        Comprobante.Sello = fc.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                    }
                    else
                    {
                        Comprobante.Sello = fc.EncryptData(Comprobante.CadenaOriginal, PrivateKeyPath);
                    }

                    CFD.Sello = Comprobante.Sello;
                }

                CFD.Xml = Objeto.GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

                // CFDXML is filled only when a file path is given. Otherwise it stays at its
                // default.
                if (!String.IsNullOrEmpty(XmlFilePath))
                {
                    Objeto.GrabarArchivoXml(XmlFilePath, CFD.Xml);
                    CFD.CFDXML = Objeto.GetArchivoXmlEx(CFD.Xml);
                    int i1 = CFD.CFDXML.IndexOf("<");
                    // Anything before the first '<' is dropped. When '<' is at position 0, or not
                    // found, the text is kept as is.
                    if (i1 > 0)
                        { CFD.CFDXML = CFD.CFDXML.Substring(i1, CFD.CFDXML.Length - i1); }
                }

                return CFD;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The GeneraFactura methos allows to create a CFD to be sent to the SAT
        /// </summary>
        /// <param name="comprobante">The CFD information</param>
        /// <param name="privateKeyPath">Path of the file with the Private key</param>
        /// <param name="xmlFilePath">Path were the CFD file will be registered</param>
        /// <param name="configuracion">Configuration to use while Generating the CFD</param>
        /// <returns>A CFDEntity with the Xml Document and the String for the original string</returns>
        public CfdEntity GeneraFactura(ComprobanteEntity comprobante, string privateKeyPath, string xmlFilePath, ConfiguracionEntity configuracion)
        {
            try
            {

                FacturaHandler handler = new FacturaHandler();
                CfdEntity cfdEntity = new CfdEntity();
                FirebirdCryptography cryptography = new FirebirdCryptography();

                comprobante.Fecha = DateTime.Now;

                DateTime fechaVigencia = cryptography.GetDateOfExpiry(privateKeyPath);

                // Since Fecha was just set to now, this check is the same as checking the invoice
                // date.
                if (DateTime.Now >= fechaVigencia)
                {
                    throw new Exception("Certificado Expiro");
                }

                handler.VerificarCamposMandatorios(comprobante, configuracion);
                comprobante.CadenaOriginal = handler.GeneraCadena(comprobante, 2, configuracion);
                cfdEntity.CadenaOriginal = comprobante.CadenaOriginal;

                comprobante.Sello = comprobante.Fecha.Year >= 2011
                    ? cryptography.EncryptDataSHA1(comprobante.CadenaOriginal, privateKeyPath)
                    : cryptography.EncryptData(comprobante.CadenaOriginal, privateKeyPath);
                cfdEntity.Sello = comprobante.Sello;

                cfdEntity.Xml = handler.GeneraArchivoXml(comprobante, 2, configuracion);
                if (!String.IsNullOrEmpty(xmlFilePath))
                {
                    handler.GrabarArchivoXml(xmlFilePath, cfdEntity.Xml);
                }

                return cfdEntity;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion Public methods
    }
}
