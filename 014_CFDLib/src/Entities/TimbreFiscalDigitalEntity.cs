using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Data from the tax authority's digital stamp. The four strings start empty.
    /// </summary>
    public class TimbreFiscalDigitalEntity
    {
        private string _UUID;
        /// <summary>
        /// Nothing assigns this, so it stays DateTime.MinValue until a stamp is loaded.
        /// </summary>
        private DateTime _FechaTimbrado;
        private string _selloCFD;
        private string _noCertificadoSAT;
        private string _selloSAT;

        /// <summary>
        /// Folio del CFDI
        /// </summary>
        public string UUID
        {
            get { return _UUID; }
            set { _UUID = value; }
        }

        /// <summary>
        /// Fecha y hora de emision del Folio
        /// </summary>
        public DateTime FechaTimbrado
        {
            get { return _FechaTimbrado; }
            set { _FechaTimbrado = value; }
        }

        /// <summary>
        /// Sello del Emisor
        /// </summary>
        public string selloCFD
        {
            get { return _selloCFD; }
            set { _selloCFD = value; }
        }

        /// <summary>
        /// Numero de Certificado SAT que realiza el Folio
        /// </summary>
        public string noCertificadoSAT
        {
            get { return _noCertificadoSAT; }
            set { _noCertificadoSAT = value; }
        }

        /// <summary>
        /// Sello del SAT
        /// </summary>
        public string selloSAT
        {
            get { return _selloSAT; }
            set { _selloSAT = value; }
        }

        public TimbreFiscalDigitalEntity()
        {
            _UUID = string.Empty;
            _selloCFD = string.Empty;
            _noCertificadoSAT = string.Empty;
            _selloSAT = string.Empty;
        }
    }
}
