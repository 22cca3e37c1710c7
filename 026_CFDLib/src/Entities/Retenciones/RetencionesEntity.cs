/*
 * Root of a withholding document: it ties the header, issuer, receiver, period and totals to a
 * list of complements, plus the original string and record ids. Every reference starts as null, so
 * Complementos must be created before anything is added to it.
 */
using CFDLib.Entities.Retenciones.Complemento;
using System.Collections.Generic;

namespace CFDLib.Entities.Retenciones
{
    public class RetencionesEntity
    {
        public int Id { get; set; }

        public int BookId { get; set; }

        public string CadenaOriginal { get; set; }

        public BaseRetencionEntity Retenciones { get; set; }

        public EmisorEntity Emisor { get; set; }

        public ReceptorEntity Receptor { get; set; }

        public PeriodoEntity Periodo { get; set; }

        public TotalesEntity Totales { get; set; }

        public List<IComplementoEntity> Complementos { get; set; }

        public RetencionesEntity() { }

        /// <summary>
        /// One member per complement class; each complement's Tipo returns its own member.
        /// </summary>
        public enum TipoComplementos
        {
            ENAJENACION_DE_ACCIONES,
            DIVIDENDOS,
            INTERESES,
            ARRENDAMIENTO_EN_FIDEICOMISO,
            PAGOS_A_EXTRANJEROS,
            PREMIOS,
            FIDEICOMISO_NO_EMPRESARIAL,
            PLANES_DE_RETIRO,
            INTERESES_HIPOTECARIOS,
            OPERACIONES_CON_DERIVADOS,
            SECTOR_FINANCIERO
        }
    }
}
