/*
 * Holds the withheld and transferred tax totals as decimals, plus tax groups that stay null until
 * assigned.
 */
namespace CFDLib.Entities.Cfd40
{
    public class Impuestos
    {
        public decimal TotalImpuestosRetenidos { get; set; }
        public decimal TotalImpuestosTraslados { get; set; }
        public Traslados Traslados { get; set; }
        public Retenciones Retenciones { get; set; }

    }
}
