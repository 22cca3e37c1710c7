namespace CFDLib.Entities
{
    using System;
    
	/// <summary>
    /// Entidad que contiene los datos relativos a la factura electrónica que se procesa.
    /// </summary>
    [Serializable]
    public class CfdEntity
    {
        #region Datos principales del CFD

        private string _serie;
        private long _folio;
        private DateTime _fecha;
        private string _cadenaOriginal;
        private string _sello;

        #endregion
    
        #region Archivos del CFD
        /// <summary>
        /// Not set by the constructor, so it is null until assigned. The text form CFDXML starts as
        /// an empty string instead.
        /// </summary>
        private byte[] xml;
        private string _CertificateSerialNumber;
        private string _CfdXml;
        #endregion

        #region Datos de sellado

        private int _FolioApprovalNumber;
        private int _FolioApprovalYear;

        #endregion

        private string _version;

        /// <summary>
        /// Datos del timbre fiscal digital
        /// </summary>
        private TimbreFiscalDigitalEntity _TimbreFiscalDigital;


        #region propiedades del CFD

        /// <summary>
        /// Propiedad que expone la serie de la factura electrónica.
        /// </summary>
        public string Serie
        {
            get{return _serie;}
            set{_serie = value;}
        }

        /// <summary>
        /// Propiedad que expone el número de folio de la factura electrónica.
        /// </summary>
        public long Folio
        {
            get{return _folio;}
            set{_folio = value;}
        }

        /// <summary>
        /// Propiedad que expone la fecha y hora de generación del cfd.
        /// </summary>
        public DateTime Fecha
        {
            get{return _fecha;}
            set{_fecha = value;}
        }

        /// <summary>
        /// Propiedad que expone la cadena original del CFD.
        /// </summary>
        public string CadenaOriginal
        {
            get{return _cadenaOriginal;}
            set{_cadenaOriginal = value;}
        }

        /// <summary>
        /// Propiedad que expone el sello del CFD.
        /// </summary>
        public string Sello
        {
            get{return _sello;}
            set{_sello = value;}
        }

        /// <summary>
        /// Propiedad que expone el arreglo de bytes del CFD o XML.
        /// </summary>
        public byte[] Xml
        {
            get{return xml;}
            set{xml = value;}
        }

        /// <summary>
        /// Propiedad que expone el numero de certificado del emisor.
        /// </summary>
        public string NoCertificado
        {
            get{return _CertificateSerialNumber;}
            set{_CertificateSerialNumber = value;}
        }

        /// <summary>
        /// Propiedad que expone el XML del CFD.
        /// </summary>
        public string CFDXML
        {
            get { return _CfdXml; }
            set { _CfdXml = value; }

        }


        /// <summary>
        /// Propiedad que expone el número de aprobación de la factura electrónica.
        /// </summary>
        public int ApprovalNumber
        {
            get { return _FolioApprovalNumber; }
            set { _FolioApprovalNumber = value; }
        }

        /// <summary>
        /// Propiedad que expone el año de aprobación de la factura electrónica.
        /// </summary>
        public int ApprovalYear
        {
            get { return _FolioApprovalYear; }
            set { _FolioApprovalYear = value; }
        }

        /// <summary>
        /// Propiedad que expone la versión del cfd
        /// </summary>
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos correspondientes al timbrado fiscal
        /// </summary>
        public TimbreFiscalDigitalEntity TimbreFiscalDigital
        {
            get { return _TimbreFiscalDigital; }
            set { _TimbreFiscalDigital = value; }
        }
        #endregion
        /// <summary>
        /// The date starts at DateTime.MinValue, which can serve as a marker that no date has been
        /// assigned.
        /// </summary>
        public CfdEntity()
        {
            _serie = string.Empty;
            _folio = 0;
            _fecha = DateTime.MinValue;
            _cadenaOriginal = string.Empty;
            _sello = string.Empty;
            _CertificateSerialNumber = string.Empty;
            _CfdXml = string.Empty;
            _FolioApprovalNumber = 0;
            _FolioApprovalYear = 0;
            _version = string.Empty;
            // A null stamp here marks a document with no stamp data attached.
            _TimbreFiscalDigital = null;
        }
    }
}
