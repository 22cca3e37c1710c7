/*
 * Holds a period as int start month, end month and year, plus string forms of the two months.
 */
namespace CFDLib.Entities.Retenciones
{
    public class PeriodoEntity
    {
        public int MesIni { get; set; }

        public int MesFin { get; set; }

        /// <summary>
        /// MesIniSAT and MesFinSAT are set separately from MesIni and MesFin, and nothing keeps the
        /// two forms consistent.
        /// </summary>
        public string MesIniSAT { get; set; }

        public string MesFinSAT { get; set; }

        public int Ejerc { get; set; }

        public class FieldNames
        {
            public const string MesInicio = "Mesinicial";
            public const string MesFin = "MesFinal";
            public const string MesInicioSAT = "MesinicialSAT";
            public const string MesFinSAT = "MesFinalSAT";
            public const string Ejerc = "Ejercicio";
            public const string Clave = "Num_doc";
        }
    }
}
