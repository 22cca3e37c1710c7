/*
 * Holds a street address, including country and place of issue, as eleven string properties over
 * private fields. The constructor sets every field to an empty string, so a new instance returns
 * no null from any getter; that holds only as long as callers do not assign null, since no setter
 * checks its value.
 */
namespace CFDLib.Entities
{
    /// <summary>
    /// Clase que representa una ubicación de la empresa o de la sucursal.
    /// </summary>
    public class UbicacionEntity
    {
        /// <summary>
        /// The setter stores whatever it is given, null included.
        /// </summary>
        private string _calle;
        /// <summary>
        /// Calle
        /// </summary>
        public string Calle
        {
            get { return _calle; }
            set { _calle = value; }
        }

        /// <summary>
        /// A string, so any text is accepted, not only digits; the same holds for NoInterior.
        /// </summary>
        private string _noExterior;
        /// <summary>
        /// Número Exterior
        /// </summary>
        public string NoExterior
        {
            get { return _noExterior; }
            set { _noExterior = value; }
        }

        private string _noInterior;
        /// <summary>
        /// Número Interior
        /// </summary>
        public string NoInterior
        {
            get { return _noInterior; }
            set { _noInterior = value; }
        }

        private string _colonia;
        /// <summary>
        /// Colonia
        /// </summary>
        public string Colonia
        {
            get { return _colonia; }
            set { _colonia = value; }
        }

        private string _localidad;
        /// <summary>
        /// Localidad
        /// </summary>
        public string Localidad
        {
            get { return _localidad; }
            set { _localidad = value; }
        }

        private string _referencia;
        /// <summary>
        /// Referencia
        /// </summary>
        public string Referencia
        {
            get { return _referencia; }
            set { _referencia = value; }
        }

        private string _municipio;
        /// <summary>
        /// Municipio
        /// </summary>
        public string Municipio
        {
            get { return _municipio; }
            set { _municipio = value; }
        }

        /// <summary>
        /// Country is kept like the other parts, as free text with no check against any list.
        /// </summary>
        private string _pais;
        /// <summary>
        /// País
        /// </summary>
        public string Pais
        {
            get { return _pais; }
            set { _pais = value; }
        }

        private string _estado;
        /// <summary>
        /// Estado
        /// </summary>
        public string Estado
        {
            get { return _estado; }
            set { _estado = value; }
        }

        /// <summary>
        /// A string, so leading zeros are kept; no format or length is checked.
        /// </summary>
        private string _codigoPostal;
        /// <summary>
        /// Código postal
        /// </summary>
        public string CodigoPostal
        {
            get { return _codigoPostal; }
            set { _codigoPostal = value; }
        }

        /// <summary>
        /// Lugar de Expedición
        /// </summary>     
        private string _lugarexpedicion;
        /// <summary>
        /// Held independently of the address parts; nothing here derives it from them.
        /// </summary>
        public string LugarExpedicion
        {
            get { return _lugarexpedicion; }
            set { _lugarexpedicion = value; }
        }       

        /// <summary>
        /// Initializes all eleven fields, LugarExpedicion included, to empty strings; a field added
        /// to the class needs a line here to keep that no-null default for new instances.
        /// </summary>
        public UbicacionEntity()
        {
            _calle = string.Empty;
            _noExterior = string.Empty;
            _noInterior = string.Empty;
            _colonia = string.Empty;
            _localidad = string.Empty;
            _referencia = string.Empty;
            _municipio = string.Empty;
            _pais = string.Empty;
            _estado = string.Empty;
            _codigoPostal = string.Empty;
            _lugarexpedicion = string.Empty;
            
        }
    }
}
