/*
 * Prize complement with an EntidadFederativa string and the total, taxed and exempt payment
 * amounts as decimals; Tipo is fixed to PREMIOS and Version starts at 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class PremiosEntity : IComplementoEntity
    {
        /// <summary>
        /// The key constants MontoTotal, MontoGravado and MontoExento pair with MontTotPago,
        /// MontTotPagoGrav and MontTotPagoExent respectively.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";
            public const string EntidadFedereativa = "EntidadFederati";
            public const string MontoTotal = "Montopagado";
            public const string MontoGravado = "Montogravado";
            public const string MontoExento = "Montoexcento";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.PREMIOS; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string EntidadFederativa { get; set; }

        public decimal MontTotPago { get; set; }

        public decimal MontTotPagoGrav { get; set; }

        public decimal MontTotPagoExent { get; set; }

        public PremiosEntity() { _Version = "1.0"; }
    }
}
