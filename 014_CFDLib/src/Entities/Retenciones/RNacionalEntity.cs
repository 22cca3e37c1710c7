/*
 * Holds a domestic receiver's RFC, name, CURP and fiscal address as strings, and each has a
 * FieldNames constant.
 */
namespace CFDLib.Entities.Retenciones
{
    public class RNacionalEntity
    {
        public string RFCRecep { get; set; }

        public string NomDenRazSocR { get; set; }

        public string CURPR { get; set; }

        public string DomicilioFiscalR { get; set; }

        public class FieldNames
        {
            public const string RFC = "RFCReceptor";
            /// <summary>
            /// This has the same value as RExtranjeroEntity.FieldNames.RazonSocial, so both
            /// constants name the same field.
            /// </summary>
            public const string RazonSocial = "RaznSocialRecep";
            public const string CURP = "CurpReceptor";
            public const string DomicilioFiscalR = "DomicilioFiscalR";
        }
    }
}
