using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que representa los datos propios del emisor de la factura electrónica (Contribuyente).
    /// </summary>
    [Serializable]
    public class EmisorEntity
    {
        /// <summary>
        /// Both addresses are null after construction, and only the text fields are initialized.
        /// </summary>
        private UbicacionEntity _domicilioFiscal;
        private UbicacionEntity _expedidoEn;
        private string _rFC;
        private string _nombre;
        private string _RegimenFiscal;
    
        /// <summary>
        /// Propiedad que representa el domiclio fiscal del contribuyente emisor de factura electrónica.
        /// </summary>
        public UbicacionEntity DomicilioFiscal
        {
            get { return _domicilioFiscal; }
            set { _domicilioFiscal = value; }
        }

        /// <summary>
        /// Propiedad que representa el domiclio de expedición para las facturas electronicas.
        /// </summary>
        public UbicacionEntity ExpedidoEn
        {
            get { return _expedidoEn; }
            set { _expedidoEn = value; }
        }

        /// <summary>
        /// Propiedad que representa el registro federal del contribuyente, también conocido como
        /// Registro Federal de Contribuyente (RFC).
        /// </summary>
        public string RFC
        {
            get { return _rFC; }
            set { _rFC = value; }
        }

        /// <summary>
        /// Propiedad que representa la razon social del emisor.
        /// </summary>
        public string Nombre
        {
            get { return _nombre; }
            set { _nombre = value; }
        }

        /// <summary>
        /// This has no XML documentation. The constructor sets it to an empty string through the
        /// property rather than the field.
        /// </summary>
        public string RegimenFiscal
        {
            get { return _RegimenFiscal; }
            set { _RegimenFiscal = value; }

        }

        public EmisorEntity()
        {
            _rFC = string.Empty;
            _nombre = string.Empty;
            RegimenFiscal = string.Empty;
        }
    }
}
