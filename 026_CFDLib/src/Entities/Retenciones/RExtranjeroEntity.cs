/*
 * Holds a foreign receiver's NumRegIdTrib and NomDenRazSocR strings, used as
 * ReceptorEntity.Extranjero; both start as null.
 */
namespace CFDLib.Entities.Retenciones
{
    public class RExtranjeroEntity
    {
        public class FieldNames
        {
            public const string NumReg = "Registrodeident";
            public const string RazonSocial = "RaznSocialRecep";

            public FieldNames() { }
        }

        public string NumRegIdTrib { get; set; }

        public string NomDenRazSocR { get; set; }

        public RExtranjeroEntity() { }
    }
}
