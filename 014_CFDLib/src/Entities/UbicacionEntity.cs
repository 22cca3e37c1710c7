/*
 * Holds an address as eleven string properties, including LugarExpedicion, each backed by its own
 * field with no validation. The constructor sets every field to an empty string, so a new instance
 * returns no nulls unless a caller assigns one. ReceptorEntity.Domicilio uses this type.
 */
namespace CFDLib.Entities
{
    public class UbicacionEntity
    {
        private string _calle;
        private string _noExterior;
        private string _noInterior;
        private string _colonia;
        private string _localidad;
        private string _referencia;
        private string _municipio;
        private string _pais;
        private string _estado;
        private string _codigoPostal;
        private string _lugarexpedicion;

        public string Calle
        {
            get { return _calle; }
            set { _calle = value; }
        }

        public string NoExterior
        {
            get { return _noExterior; }
            set { _noExterior = value; }
        }

        public string NoInterior
        {
            get { return _noInterior; }
            set { _noInterior = value; }
        }

        public string Colonia
        {
            get { return _colonia; }
            set { _colonia = value; }
        }

        public string Localidad
        {
            get { return _localidad; }
            set { _localidad = value; }
        }

        public string Referencia
        {
            get { return _referencia; }
            set { _referencia = value; }
        }

        public string Municipio
        {
            get { return _municipio; }
            set { _municipio = value; }
        }

        public string Estado
        {
            get { return _estado; }
            set { _estado = value; }
        }

        public string Pais
        {
            get { return _pais; }
            set { _pais = value; }
        }

        /// <summary>
        /// CodigoPostal is text, so leading zeros stay as written.
        /// </summary>
        public string CodigoPostal
        {
            get { return _codigoPostal; }
            set { _codigoPostal = value; }
        }

        public string LugarExpedicion
        {
            get { return _lugarexpedicion; }
            set { _lugarexpedicion = value; }
        }

        /// <summary>
        /// Empty defaults let callers join or compare fields without null checks, but the setters
        /// still accept null, which brings that case back.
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
