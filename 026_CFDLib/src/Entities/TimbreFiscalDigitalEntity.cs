using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad Timbrado del SAT
    /// </summary>
    public class TimbreFiscalDigitalEntity
    {
        /// <summary>
        /// Every string field starts empty rather than null. FechaTimbrado is left at
        /// DateTime.MinValue, so an unstamped instance has no meaningful stamp date.
        /// </summary>
        private string _UUID;
        /// <summary>
        /// Folio Fiscal del SAT
        /// </summary>
        public string UUID
        {
            get { return _UUID; }
            set { _UUID = value; }
        }

        private DateTime _FechaTimbrado;
        /// <summary>
        /// Fecha de Timbrado
        /// </summary>
        public DateTime FechaTimbrado
        {
            get { return _FechaTimbrado; }
            set { _FechaTimbrado = value; }
        }

        private string _selloCFD;
        /// <summary>
        /// Sello del Documento donde se utilizó la factura
        /// </summary>
        public string selloCFD
        {
            get { return _selloCFD; }
            set { _selloCFD = value; }
        }

        private string _noCertificadoSAT;
        /// <summary>
        /// Número de Certificado del SAT
        /// </summary> 
        public string noCertificadoSAT
        {
            get { return _noCertificadoSAT; }
            set { _noCertificadoSAT = value; }
        }

        private string _selloSAT;
        /// <summary>
        /// Sello del SAT
        /// </summary> 
        public string selloSAT
        {
            get { return _selloSAT; }
            set { _selloSAT = value; }
        }

        /// <summary>
        /// Consumers can test for an empty UUID to tell that no stamp data has been loaded. A null
        /// check will not show this.
        /// </summary>
        public TimbreFiscalDigitalEntity()
        {
            _UUID = string.Empty;
            _selloCFD = string.Empty;
            _noCertificadoSAT = string.Empty;
            _selloSAT = string.Empty;
        }
    }
}
