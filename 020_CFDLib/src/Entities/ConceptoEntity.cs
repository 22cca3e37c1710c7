using System.Collections.Generic;
using System;
using CFDLib.Entities.Cfd33;

namespace CFDLib.Entities
{
    /// <summary>
    /// Entidad que contiene los datos propios de la factura que se esta facturando, son los productos o
    /// servicios que se estan facturando en esta ocación.
    /// </summary>
    [Serializable]
    public class ConceptoEntity 
    {
        /// <summary>
        /// Importe is stored separately and not computed from Cantidad and ValorUnitario. For
        /// example, a quantity of 3 at 10.5 gives 31.5 only if the caller sets it.
        /// </summary>
        private double _cantidad;
        private string _unidad;
        private string _noIdentificacion;
        private string _descripcion;        
        private double _valorUnitario;
        private double _importe;

        /// <summary>
        /// Lista de información adicional con respecto a la importación de mercancias
        /// </summary>
        private List<InformacionAduaneraEntity> _InformacionAduanera;

        /// <summary>
        /// Datos del predial
        /// </summary>
        private List<CuentaPredialEntity> _CuentaPredial;

        /// <summary>
        /// Datos del complemento del concepto
        /// </summary>
        private ComplementoConcepto _ComplementoConcepto;

        /// <summary>
        /// Propiedad que expone la cantidad de producto a facturar
        /// </summary>
        public double Cantidad
        {
            get { return _cantidad; }
            set { _cantidad = value; }
        }

        /// <summary>
        /// Propiedad que expone la unidad de medida del producto facturado
        /// </summary>
        public string Unidad
        {
            get { return _unidad; }
            set { _unidad = value; }
        }

        /// <summary>
        /// Propiedad que expone la clave del producto facturado, puede ser un numero de pieza, código identificativo del producto, etc
        /// </summary>
        public string NoIdentificacion
        {
            get { return _noIdentificacion; }
            set { _noIdentificacion = value; }
        }

        /// <summary>
        /// Propiedad que expone la descripcion del producto facturado.
        /// </summary>
        public string Descripcion
        {
            get { return _descripcion; }
            set { _descripcion = value; }
        }

        /// <summary>
        /// Propiedad que expone valor unitario del producto que se esta facturando.
        /// </summary>
        public double ValorUnitario
        {
            get { return _valorUnitario; }
            set { _valorUnitario = value; }
        }

        /// <summary>
        /// Propiedad que contiene el valor unitario por la cantidad del producto facturado.
        /// </summary>
        public double Importe
        {
            get { return _importe; }
            set { _importe = value; }
        }

        /// <summary>
        /// Propiedad que expone la informacion del pedimento
        /// </summary>
        public List<InformacionAduaneraEntity> InformacionAduanera
        {
            get { return _InformacionAduanera; }
            set { _InformacionAduanera = value; }
        }

        /// <summary>
        /// Propiedad que expone la información del predial
        /// </summary>
        public List<CuentaPredialEntity> CuentaPredial
        {
            get { return _CuentaPredial; }
            set { _CuentaPredial = value; }
        }

        /// <summary>
        /// Propiedad que expone la información del complemento del concepto
        /// </summary>
        public ComplementoConcepto ComplementoConcepto
        {
            get { return _ComplementoConcepto; }
            set { _ComplementoConcepto = value; }
        }

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public ConceptoEntity()
        {
            _cantidad = 0.0;
            _unidad = string.Empty;
            _noIdentificacion = string.Empty;
            _descripcion = string.Empty;
            _valorUnitario = 0.0;
            _importe = 0.0;
        }
    }
}
