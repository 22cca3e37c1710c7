/*
 * Holds a receiver's RFC, Nombre, Email and an optional UbicacionEntity address as plain
 * properties.
 */
namespace CFDLib.Entities
{
    public class ReceptorEntity
    {
        //tipo de dato UbicacionEntity
        private UbicacionEntity _domicilio;
        private string _rFC;
        private string _nombre;
        private string _Email;

        /// <summary>
        /// Domicilio del Receptor
        /// </summary>
        public UbicacionEntity Domicilio
        {
            get { return _domicilio; }
            set { _domicilio = value; }
        }

        public string RFC
        {
            get { return _rFC; }
            set { _rFC = value; }
        }

        public string Nombre
        {
            get { return _nombre; }
            set { _nombre = value; }
        }

        public string Email
        {
            get { return _Email; }
            set { _Email = value; }
        }

        /// <summary>
        /// The strings start empty but Domicilio is left null, so code that reads address fields
        /// has to check it or assign a new UbicacionEntity first.
        /// </summary>
        public ReceptorEntity()
        {
            _rFC = string.Empty;
            _nombre = string.Empty;
            _Email = string.Empty;
        }
    }
}
