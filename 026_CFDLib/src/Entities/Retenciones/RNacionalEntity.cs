/*
 * Holds a domestic receiver's RFCRecep, NomDenRazSocR and CURPR, used as ReceptorEntity.Nacional.
 * Its RazonSocial key string is the same as the one in RExtranjeroEntity.
 */
namespace CFDLib.Entities.Retenciones
{
    public class RNacionalEntity
    {
        public class FieldNames
        {
            public const string RFC = "RFCReceptor";
            public const string RazonSocial = "RaznSocialRecep";
            public const string CURP = "CurpReceptor";

            public FieldNames() { }
        }

        public string RFCRecep { get; set; }

        public string NomDenRazSocR { get; set; }

        public string CURPR { get; set; }

        public RNacionalEntity() { }
    }
}
