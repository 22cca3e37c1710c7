/*
 * Gathers one retention document into a single object: header, issuer, receiver, period, totals, a
 * source string and a list of complements. Each complement reports its kind through
 * TipoComplementos. Every part starts null until assigned.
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

        /// <summary>
        /// The members take the values 0 to 10 in declared order, so reordering or inserting a
        /// member changes the number behind any stored or compared value.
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
