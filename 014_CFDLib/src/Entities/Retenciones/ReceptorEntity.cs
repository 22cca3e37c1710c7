/*
 * Holds a receiver's nationality and e-mail, with optional domestic and foreign parts.
 */
namespace CFDLib.Entities.Retenciones
{
    public class ReceptorEntity
    {
        public string Nacionalidad { get; set; }

        public string eMail { get; set; }

        /// <summary>
        /// Both parts start null, and nothing here forces only one of them to be set.
        /// </summary>
        public RNacionalEntity Nacional { get; set; }

        public RExtranjeroEntity Extranjero { get; set; }

        public class FieldNames
        {
            public const string Nacionalidad = "NacionalidadRec";
            public const string Clave = "Num_doc";
            public const string email = "email";
        }
    }
}
