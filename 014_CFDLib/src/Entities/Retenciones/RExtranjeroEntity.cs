/*
 * Holds a foreign receiver's registration number and name; the name constant has the same value as
 * the one in RNacionalEntity.
 */
namespace CFDLib.Entities.Retenciones
{
    public class RExtranjeroEntity
    {
        public string NumRegIdTrib { get; set; }

        public string NomDenRazSocR { get; set; }

        public class FieldNames
        {
            public const string NumReg = "Registrodeident";
            public const string RazonSocial = "RaznSocialRecep";
        }
    }
}
