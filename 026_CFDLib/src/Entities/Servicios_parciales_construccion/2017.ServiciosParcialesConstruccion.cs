using System;

namespace CFDLib.Entities.Servicios_parciales_construccion
{
    /// <summary>
    /// The constructor sets nothing. Version, NumPerLicoAut and Inmueble all stay null until
    /// assigned, so any writer must supply the version and the property node itself.
    /// </summary>
    public class CLS_ServiciosParcialesEntity
    {
        private string m_Version;
        /// <summary>
        /// Indica la versión de la especificación "ServiciosParcialesConstruccion".
        /// </summary>
        public string Version
        {
            get { return m_Version; }
            set { m_Version = value; }
        }

        private string m_NumPerLicoAut;
        /// <summary>
        /// Indica el número de permiso, licencia o autorización tratándose de contribuyentes dedicados al arrendamiento de casa habitación.
        /// </summary>
        public string NumPerLicoAut
        {
            get { return m_NumPerLicoAut; }
            set { m_NumPerLicoAut = value; }
        }

        /// <summary>
        /// Null by default even though the node is described as mandatory. Code that reads
        /// Inmueble.Calle and similar fields must check for null first.
        /// </summary>
        private CLS_Inmueble m_Inmueble;
        /// <summary>
        /// Clase que representa el nodo inmueble.
        /// Nodo obligatorio para expresar el domicilio del inmueble del Contribuyente cuando se utilicen los SERVICIOS PARCIALES DE CONSTRUCCIÓN.
        /// </summary>
        public CLS_Inmueble Inmueble
        {
            get { return m_Inmueble; }
            set { m_Inmueble = value; }
        }


        public CLS_ServiciosParcialesEntity()
        {

        }
    }

    /// <summary>
    /// Unlike UbicacionEntity, none of these fields are initialised. Each address part is null
    /// until set, so empty and missing cannot be told apart only by value.
    /// </summary>
    public class CLS_Inmueble
    {
        private string m_Calle;
        /// <summary>
        /// Indica la calle en la que se da la prestación del servicio por el retenedor o la calle de su domicilio en caso de que dicha prestación se de en el mismo.
        /// </summary>
        public string Calle
        {
            get { return m_Calle; }
            set { m_Calle = value; }
        }

        private string m_NoExterior;
        /// <summary>
        /// Indica el número exterior donde se da la prestación del servicio por el retenedor.
        /// </summary>
        public string NoExterior
        {
            get { return m_NoExterior; }
            set { m_NoExterior = value; }
        }

        private string m_NoInterior;
        /// <summary>
        /// Numero interior en el que se da la prestación del servicio por el retenedor.
        /// </summary>
        public string NoInterior
        {
            get { return m_NoInterior; }
            set { m_NoInterior = value; }
        }

        private string m_Colonia;
        /// <summary>
        /// Colonia en la que se da la prestación del servicio por el retenedor.
        /// </summary>
        public string Colonia
        {
            get { return m_Colonia; }
            set { m_Colonia = value; }
        }

        private string m_Localidad;
        /// <summary>
        /// Indica la localidad en la que se da la prestación del servicio por el retenedor.
        /// </summary>
        public string Localidad
        {
            get { return m_Localidad; }
            set { m_Localidad = value; }
        }

        private string m_Referencia;
        /// <summary>
        /// Indica las referencias adicionales que ayuden a ubicar el domicilio del servicio por el retenedor adicionales a las que ya se incluyen.
        /// </summary>
        public string Referencia
        {
            get { return m_Referencia; }
            set { m_Referencia = value; }
        }

        private string m_Municipio;
        /// <summary>
        /// Indica el municipio el cual se tiene registrado en el catálogo publicado en la página del SAT y que tiene vigente. El catálogo de municipios se encuentra integrado en el anexo 20. 
        /// </summary>
        public string Municipio
        {
            get { return m_Municipio; }
            set { m_Municipio = value; }
        }

        private string m_Estado;
        /// <summary>
        /// Indica el estado del domicilio en donde se da la prestación del servicio por parte del retenedor.
        /// </summary>
        public string Estado
        {
            get { return m_Estado; }
            set { m_Estado = value; }
        }

        private string m_CodigoPostal;
        /// <summary>
        /// Código postal del domicilio del inmueble por parte donde se da la prestación del servicio por parte del retenedor.
        /// </summary>
        public string CodigoPostal
        {
            get { return m_CodigoPostal; }
            set { m_CodigoPostal = value; }
        }


        /// <summary>
        /// Leaves every field null. Callers must assign whichever parts their output requires.
        /// </summary>
        public CLS_Inmueble()
        {

        }
    }
}
