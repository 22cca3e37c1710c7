/*
 * Holds the document totals as decimals, plus a list of ImpRetenidos lines.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Retenciones
{
    public class TotalesEntity
    {
        public decimal MontoTotOperacion { set; get; }

        public decimal MontoTotGrav { set; get; }

        public decimal MontoTotExent { set; get; }

        /// <summary>
        /// MontTotRet is stored, not summed from ImpuestosRetenidos, so callers keep the total and
        /// the lines in agreement.
        /// </summary>
        public decimal MontTotRet { set; get; }

        public decimal UtilidadBimestral { set; get; }

        public decimal ISRCorrespondiente { set; get; }

        /// <summary>
        /// This list is null until assigned, so a list is needed before Add.
        /// </summary>
        public List<ImpRetenidos> ImpuestosRetenidos { set; get; }

        public class FieldNames
        {
            public const string TotOperacion = "Montototal";
            public const string TotGravado = "Montogravado";
            public const string TotExento = "Montoexento";
            public const string TotRetenido = "Montototalreten";
            public const string UtilidadBimestral = "UtilidadBimestral";
            public const string ISRCorrespondiente = "ISRCorrespondiente";
            public const string Clave = "Num_doc";
        }
    }
}
