/*
 * Holds the receiver: a Nacionalidad string, an email, and two children, Nacional and Extranjero,
 * which start as null and are set independently of Nacionalidad.
 */
namespace CFDLib.Entities.Retenciones
{
    public class ReceptorEntity
    {
        public class FieldNames
        {
            public const string Nacionalidad = "NacionalidadRec";
            public const string Clave = "Num_doc";
            public const string email = "email";

            public FieldNames() { }
        }

        public string Nacionalidad { get; set; }

        public string eMail { get; set; }

        public RNacionalEntity Nacional { get; set; }

        public RExtranjeroEntity Extranjero { get; set; }

        public ReceptorEntity() { }
    }
}
