/*
 * Holds the totals of a withholding document as decimals, operation, taxed, exempt and withheld,
 * plus the list of ImpRetenidos lines. Nothing here sums the lines into MontTotRet, and the list
 * starts as null.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Retenciones
{
    public class TotalesEntity
    {
        public class FieldNames
        {
            public const string TotOperacion = "Montototal";
            public const string TotGravado = "Montogravado";
            public const string TotExento = "Montoexento";
            public const string TotRetenido = "Montototalreten";
            public const string Clave = "Num_doc";

            public FieldNames() { }
        }

        public decimal MontoTotOperacion { get; set; }

        public decimal MontoTotGrav { get; set; }

        public decimal MontoTotExent { get; set; }

        public decimal MontTotRet { get; set; }

        public List<ImpRetenidos> ImpuestosRetenidos { get; set; }

        public TotalesEntity() { }
    }
}
