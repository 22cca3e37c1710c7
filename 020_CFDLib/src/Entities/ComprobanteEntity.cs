using System;
using System.Collections.Generic;
using CFDLib.Enumerations;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que almacena los datos del comprobante fiscal.
    /// </summary>
    [Serializable]
    public class ComprobanteEntity
    {
        /// <summary>
        /// The emitter, recipient, line items, taxes and complements are not created by the
        /// constructor. They stay null until assigned.
        /// </summary>
        private EmisorEntity _emisor;
        private ReceptorEntity _receptor;
        private List<ConceptoEntity> _conceptos;
        private ImpuestosEntity _impuestos;        
        private ComplementoEntity _complemento;
        private ComplementoDetallistaEntity _complementoDetallista;
        private string _version;
        private string _serie;
        private long _folio;
        /// <summary>
        /// This field is left at default(DateTime) by the constructor, while _fechaFormatted starts
        /// empty. The two only agree once Fecha has been set.
        /// </summary>
        private DateTime _fecha;
        /// <summary>
        /// This is derived only inside the Fecha setter and has no setter of its own. Any change to
        /// the date must go through Fecha to keep the two in step.
        /// </summary>
        private string _fechaFormatted;
        private string _sello;
        private int _noAprobacion;
        private int _anoAprobacion;
        private string _formaDePago;
        private string _noCertificado;
        private string _certificado;
        private string _condicionesDePago;        
        /// <summary>
        /// Amounts here are doubles, unlike the payroll entities, which use decimal. Rounding to
        /// the configured number of decimals has to happen wherever these values are formatted.
        /// </summary>
        private double _subTotal;
        private double _descuento;
        private string _motivoDescuento;        
        private double _total;
        private string _metodoDePago;
        private enumTipoDeComprobante _tipoDeComprobante;
        private string _cadenaOriginal;
        private string _NumeroControl;
        private string _NumCtaPago;
        private string _FolioFiscalOrig;
        private string _SerieFolioFiscalOrig;
        private DateTime _FechaFolioFiscalOrig;
        private double _MontoFolioFiscalOrig; 
      
        private string _LugarExpedicion;
        private bool _IsCancelled;
        /// <summary>
        /// Zero after construction means no exchange rate has been given.
        /// </summary>
        private double m_TipoCambio;
        private string m_Moneda;

        /// <summary>
        /// Propiedad que expone los datos del emisor del comprobante.
        /// </summary>
        public EmisorEntity Emisor
        {
            get { return _emisor; }
            set { _emisor = value; }
        }

        public ReceptorEntity Receptor
        {
            get { return _receptor; }
            set { _receptor = value; }
        }

        /// <summary>
        /// Lista generica que representa los conceptos del comprobante en general.
        /// </summary>
        public List<ConceptoEntity> Conceptos
        {
            get { return _conceptos; }
            set { _conceptos = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento impuestos.
        /// </summary>
        public ImpuestosEntity Impuestos
        {
            get { return _impuestos; }
            set { _impuestos = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento
        /// </summary>
        public ComplementoEntity Complemento
        {
            get { return _complemento; }
            set { _complemento = value; }
        }

        /// <summary>
        /// Propiedad que expone los datos del complemento para sector detallista.
        /// </summary>
        public ComplementoDetallistaEntity ComplementoDetallista
        {
            get { return _complementoDetallista; }
            set { _complementoDetallista = value; }
        }

        /// <summary>
        /// Propiedad que expone la versión del comprobante.
        /// </summary>
        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        /// <summary>
        /// Propiedad que expone la serie de la factura electrónica.
        /// </summary>
        public string Serie
        {
            get { return _serie; }
            set { _serie = value; }
        }

        /// <summary>
        /// Propiedad que expone el folio de la factura electrónica.
        /// </summary>
        public long Folio
        {
            get { return _folio; }
            set { _folio = value; }
        }

        /// <summary>
        /// Propiedad que expone la fecha de generación de la factura electronica.
        /// </summary>
        public DateTime Fecha
        {
            get { return _fecha; }             
            // The "s" format always produces the sortable pattern yyyy-MM-ddTHH:mm:ss whatever the
            // current culture, so 5 March 2020 14:07:09 becomes "2020-03-05T14:07:09". The Kind
            // and the fractional seconds are dropped.
            set 
            {   
                _fecha = value;
                // The two Replace calls only change characters when the formatted text holds a
                // space or a slash. For the "s" pattern the T and dashes are already present.
                _fechaFormatted = _fecha.ToString("s").Replace(' ', 'T').Replace('/', '-');
            }
        }

        /// <summary>
        /// Propiedad que expone la fecha del comprobante con el formato yyyy-MM-ddTHH:mm:ss.
        /// </summary>
        public string FechaFormatted
        {
            // This stays an empty string until Fecha is assigned for the first time.
            get { return _fechaFormatted; }
        }

        /// <summary>
        /// Propiedad que expone el sello digital del cfd o factura electrónica.
        /// </summary>
        public string Sello
        {
            get { return _sello; }
            set { _sello = value; }
        }

        /// <summary>
        /// Propiedad que expone el número de aprobación del comprobante.
        /// </summary>
        public int NoAprobacion
        {
            get { return _noAprobacion; }
            set { _noAprobacion = value; }
        }

        /// <summary>
        /// Propiedad que expone el año de aprobación del comprobante.
        /// </summary>
        public int AnoAprobacion
        {
            get { return _anoAprobacion; }
            set { _anoAprobacion = value; }
        }

        /// <summary>
        /// Propiedad que expone la forma de pago de la factura.
        /// </summary>
        public string FormaDePago
        {
            get { return _formaDePago; }
            set { _formaDePago = value; }
        }

        /// <summary>
        /// Propiedad que expone el numero de certificado de sellado.
        /// </summary>
        public string NoCertificado
        {
            get { return _noCertificado; }
            set { _noCertificado = value; }
        }

        /// <summary>
        /// Propiedad que expone el certificado que ampara el número de certificado.
        /// </summary>
        public string Certificado
        {
            get { return _certificado; }
            set { _certificado = value; }
        }

        /// <summary>
        /// Propiedad que expone las condiciones de pago acordadas entre el emisor y el receptor.
        /// </summary>
        public string CondicionesDePago
        {
            get { return _condicionesDePago; }
            set { _condicionesDePago = value; }
        }

        /// <summary>
        /// Propiedad que expone el subtotal del comprobante.
        /// </summary>
        public double SubTotal
        {
            get { return _subTotal; }
            set { _subTotal = value; }
        }

        /// <summary>
        /// Propiedad que expone el descuento aplicado al subtotal.
        /// </summary>
        public double Descuento
        {
            get { return _descuento; }
            set { _descuento = value; }
        }

        /// <summary>
        /// Propiedad que expone el motivo del descuento.
        /// </summary>
        public string MotivoDescuento
        {
            get { return _motivoDescuento; }
            set { _motivoDescuento = value; }
        }

        /// <summary>
        /// Defaults to 0.0, and the constructor sets Moneda to an empty string.
        /// </summary>
        public double TipoCambio
        {
            get { return m_TipoCambio; }
            set { m_TipoCambio = value; }
        }

        public string Moneda
        {
            get { return m_Moneda; }
            set { m_Moneda = value; }
        }

        /// <summary>
        /// Propiedad que expone el total del comprobante.
        /// </summary>
        public double Total
        {
            get { return _total; }
            set { _total = value; }
        }

        /// <summary>
        /// Propiedad que expone el metodo de pago del comprobante.
        /// </summary>
        public string MetodoDePago
        {
            get { return _metodoDePago; }
            set { _metodoDePago = value; }
        }

        /// <summary>
        /// Propiedad que expone el tipo de comprobante a generar.
        /// </summary>
        public enumTipoDeComprobante TipoDeComprobante
        {
            get { return _tipoDeComprobante; }
            set { _tipoDeComprobante = value; }
        }

        /// <summary>
        /// Propiedad que expone la cadena original del comprobante.
        /// </summary>
        public string CadenaOriginal
        {
            get { return _cadenaOriginal; }
            set { _cadenaOriginal = value; }
        }

        /// <summary>
        /// Propiedad que expone el numero de control del comprobante.
        /// </summary>
        public string NumeroControl
        {
            get { return _NumeroControl; }
            set { _NumeroControl = value; }
        }

        /// <summary>
        /// Campo que contiene en número de cuenta utilizado para el pago del comprobante.
        /// </summary>
        public string NumCtaPago
        {
            get { return _NumCtaPago; }
            set { _NumCtaPago = value; }
        }

        /// <summary>
        /// Propiedad que expone el folio fiscal de la Factura Original
        /// </summary>
        public string FolioFiscalOrig
        {

            get { return _FolioFiscalOrig; }
            set { _FolioFiscalOrig = value; }
        }

        /// <summary>
        /// Propiedad que expone el número de serie de la Factura Original
        /// </summary>
        public string SerieFolioFiscalOrig
        {
            get { return _SerieFolioFiscalOrig; }
            set { _SerieFolioFiscalOrig = value; }
        }

        /// <summary>
        /// Propiedad que expone la fecha de la Factura Original
        /// </summary>
        public DateTime FechaFolioFiscalOrig
        {
            get { return _FechaFolioFiscalOrig; }
            set { _FechaFolioFiscalOrig = value; }
        }

        /// <summary>
        /// Propiedad que expone el monto del folio de la Factura Original
        /// </summary>
        public double MontoFolioFiscalOrig
        {
            get { return _MontoFolioFiscalOrig; }
            set { _MontoFolioFiscalOrig = value; }
        }

        /// <summary>
        /// Propiedad que expone el lugar de expedición.
        /// </summary>
        public string LugarExpedicion
        {
            get { return _LugarExpedicion; }
            set { _LugarExpedicion = value; }
        }

        /// <summary>
        /// False after construction. Nothing in this class changes it except the setter.
        /// </summary>
        public bool IsCancelled
        {
            get { return _IsCancelled; }
            set { _IsCancelled = value; }
        }

        /// <summary>
        /// Strings start empty and numbers start at zero, so serializing a fresh instance meets no
        /// null text fields. The date fields and the object references are not initialized here.
        /// </summary>
        public ComprobanteEntity()
        {
            _version = string.Empty;
            _serie = string.Empty;
            _folio = 0;
            _fechaFormatted = string.Empty;
            _sello = string.Empty;
            _noAprobacion = 0;
            _anoAprobacion = 0;
            _formaDePago = string.Empty;
            _noCertificado = string.Empty;
            _certificado = string.Empty;
            _condicionesDePago = string.Empty;
            _subTotal = 0.0;
            _descuento = 0.0;
            _motivoDescuento = string.Empty;
            m_TipoCambio = 0.0;
            m_Moneda = string.Empty;
            _total = 0.0;
            _metodoDePago = string.Empty;
            _NumCtaPago = string.Empty;
            _MontoFolioFiscalOrig = 0.0;
            _FolioFiscalOrig = string.Empty;
            _SerieFolioFiscalOrig = string.Empty;
            _IsCancelled = false;
        }
    }
}
