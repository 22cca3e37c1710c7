/*
 * Holds a Version, a NumPerLicoAut string and a property address (CLS_Inmueble), all as plain
 * properties. Neither class has a constructor, so every string and the Inmueble reference start
 * null. UbicacionEntity differs here, because its strings start empty.
 */
using System;

namespace CFDLib.Entities.Servicios_parciales_construccion
{
    public class CLS_ServiciosParcialesEntity
    {
        private string m_Version;
        /// <summary>
        /// String and string are the same type, so the capitalized alias changes nothing.
        /// </summary>
        private String m_NumPerLicoAut;
        private CLS_Inmueble m_Inmueble;

        public string Version
        {
            get { return m_Version; }
            set { m_Version = value; }
        }
        public String NumPerLicoAut
        {
            get { return m_NumPerLicoAut; }
            set { m_NumPerLicoAut = value; }
        }
        /// <summary>
        /// Null until assigned, so create a CLS_Inmueble before setting any of its fields.
        /// </summary>
        public CLS_Inmueble Inmueble
        {
            get { return m_Inmueble; }
            set { m_Inmueble = value; }
        }
    }
    /// <summary>
    /// Has the address fields of UbicacionEntity except Pais and LugarExpedicion, but starts them
    /// null rather than empty, so code that copies between the two types has to handle both
    /// defaults.
    /// </summary>
    public class CLS_Inmueble
    {
        private string m_Calle;
        private string m_NoExterior;
        private string m_NoInterior;
        private string m_Colonia;
        private string m_Localidad;
        private string m_Referencia;
        private string m_Municipio;
        private string m_Estado;
        private string m_CodigoPostal;

        public string Calle
        {
            get { return m_Calle; }
            set { m_Calle = value; }
        }
        public string NoExterior
        {
            get { return m_NoExterior; }
            set { m_NoExterior = value; }
        }
        public string NoInterior
        {
            get { return m_NoInterior; }
            set { m_NoInterior = value; }
        }
        public string Colonia
        {
            get { return m_Colonia; }
            set { m_Colonia = value; }
        }
        public string Localidad
        {
            get { return m_Localidad; }
            set { m_Localidad = value; }
        }
        public string Referencia
        {
            get { return m_Referencia; }
            set { m_Referencia = value; }
        }
        public string Municipio
        {
            get { return m_Municipio; }
            set { m_Municipio = value; }
        }
        public string Estado
        {
            get { return m_Estado; }
            set { m_Estado = value; }
        }
        /// <summary>
        /// CodigoPostal is a string, so leading zeros are kept as written.
        /// </summary>
        public string CodigoPostal
        {
            get { return m_CodigoPostal; }
            set { m_CodigoPostal = value; }
        }
    }
}
