/*
 * Holds the period of a withholding document as three ints, start month, end month and fiscal
 * year, with no range checks; all start at zero.
 */
namespace CFDLib.Entities.Retenciones
{
    public class PeriodoEntity
    {
        public class FieldNames
        {
            public const string MesInicio = "Mesinicial";
            public const string MesFin = "MesFinal";
            public const string Ejerc = "Ejercicio";
            public const string Clave = "Num_doc";

            public FieldNames() { }
        }

        public int MesIni { get; set; }

        public int MesFin { get; set; }

        public int Ejerc { get; set; }

        public PeriodoEntity() { }
    }
}
