using CFDLib.Entities;
using CFDLib.Bussines;
using System;
using System.Collections.Generic;
using Cryptography.Components;
using System.Xml.Serialization;
using System.Xml.Schema;
using CFDLib.Entities.Cfd40;

namespace CFDLib
{
    /// <summary>
    /// Clase de comunicacion con Dalvatix cliente-servidor
    /// </summary>
    public partial class CFD40
    {
        private DalvatixCFDIService.Service m_DalvatixCFDIService;

        private List<string> _fields;
        /// <summary>
        /// Inicializa una nueva instancia de la clase CFD40.
        /// </summary>
        public CFD40()
        {
        }

        #region GeneraFactura

        /// <summary>
        /// Genera la factura, sella.
        /// </summary>
        /// <param name="Certificado">Entidad con los datos del certificado.</param>
        /// <param name="Folios">Entidad con la informacion de folios.</param>
        /// <param name="Comprobante">Entidad con los datos de la factura.</param>
        /// <param name="PrivateKeyPath">Ruta del archivo .key.</param>
        /// <param name="XmlFilePath">Ruta nombre de archivo .xml.</param>
        /// <param name="EnProduccion">Indica si se trabaja en produccion.</param>
        /// <returns>entidad CFD</returns>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante,
            string PrivateKeyPath, string XmlFilePath, bool EnProduccion)
        {
            // Uses a default ConfiguracionEntity, so sealing and decimal places follow its default
            // values.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity(), EnProduccion);
        }

        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, Comprobante Comprobante, string PrivateKeyPath, string XmlFilePath,
            ConfiguracionEntity Configuration, bool EnProduccion)
        {
            FirebirdCryptography m_encryption;
            FacturaHandler m_FacturaHandler = new FacturaHandler();

            CfdEntity _Factura = new CfdEntity();
            /* inicializando objeto de encriptecion */
            m_encryption = new FirebirdCryptography { PrivateKeySize = Certificado.PrivateKeyLength };

            /* verificando que el certificado siga vigente */
            DateTime expiryDate = m_encryption.GetDateOfExpiry(PrivateKeyPath);

            // para validar que la fecha de la factura no sea mayor a la de expiracion
            if (Comprobante.Fecha >= expiryDate)
            {
                // The invoice date must be strictly before the certificate expiry; a date equal to
                // the expiry is rejected too.
                throw new Exception("Certificado Expiro");
            }

            /* obteniendo datos del comprobante*/
            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            // The folio is taken from NextFolio as-is; nothing here advances it, so calling this
            // twice with the same Folios repeats the number.
            Comprobante.Folio = Folios.NextFolio.ToString();
            // A date with no time part (exactly midnight) gets the current clock time on the same
            // day, so midnight itself can never be kept as an issue time.
            if (Comprobante.Fecha.Hour == 0 && Comprobante.Fecha.Minute == 0 && Comprobante.Fecha.Second == 0)
                Comprobante.Fecha = new DateTime(Comprobante.Fecha.Year, Comprobante.Fecha.Month, Comprobante.Fecha.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);

            /* Guardando datos de isntanciua */
            _Factura.Version = Comprobante.Version;
            _Factura.NoCertificado = Comprobante.NoCertificado;
            _Factura.Serie = Comprobante.Serie;
            _Factura.Folio = Folios.NextFolio;

            VerificarCamposMandatorios(Comprobante, Configuration);

            // Special characters are cleaned before the original chain is built, so the chain and
            // the seal cover the same text written to the XML.
            Comprobante = VerificaCaracteresEspeciales(Comprobante, Configuration);

            /* generando cadena origina. */
            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            _Factura.CadenaOriginal = Comprobante.CadenaOriginal;

            /* sellando documento */
            if (Configuration.SellarComprobante)
            {
                // The seal is computed over the original chain only when SellarComprobante is set;
                // otherwise Sello is left as it was on the Comprobante.
                Comprobante.Sello = m_encryption.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
                _Factura.Sello = Comprobante.Sello;
            }

            /* grabando .xml */
            _Factura.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            // verificando si usuario pidio se  grabara archivo .xml*/
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                // The file is written only when a path is given; with a null or empty path CFDXML
                // stays unset.
                m_FacturaHandler.GrabarArchivoXml(XmlFilePath, _Factura.Xml);
                _Factura.CFDXML = m_FacturaHandler.GetArchivoXmlEx(_Factura.Xml);
                // Drops any leading text before the first "<" so CFDXML starts at the XML root;
                // pos 0 means it already does, and -1 (no "<") leaves it untouched.
                int pos = _Factura.CFDXML.IndexOf("<");
                if (pos > 0)
                {
                    _Factura.CFDXML = _Factura.CFDXML.Substring(pos, _Factura.CFDXML.Length-pos);
                }
            }
            return _Factura;
        }

        #endregion

    }
}
