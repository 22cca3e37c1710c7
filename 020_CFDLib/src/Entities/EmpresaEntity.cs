/*
 * Holds a company's RFC, name and address as plain settable properties.
 */
using System;

namespace CFDLib.Entities
{
    [Serializable]
    public class EmpresaEntity
    {
        private string _rFC;
        private string _nombre;

        private UbicacionEntity _domicilio;
 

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

        public UbicacionEntity Domicilio
        {
            get { return _domicilio; }
            set { _domicilio = value; }
        }

        public EmpresaEntity()
        {
            // Only the two strings get defaults; Domicilio stays null until assigned.
            _rFC = string.Empty;
            _nombre = string.Empty;
        }
    }
}
