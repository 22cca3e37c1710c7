/*
 * Derivatives complement holding two decimal amounts, MontGanAcum and MontPerdDed, with Tipo fixed
 * to OPERACIONES_CON_DERIVADOS and a settable Version that the constructor presets to 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class OperacionesconderivadosEntity : IComplementoEntity
    {
        /// <summary>
        /// Keys for the fields; the amount keys equal the property names, and Clave has no matching
        /// property.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoVersion";
            public const string MontGanAcum = "MontGanAcum";
            public const string MontPerdDed = "MontPerdDed";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public decimal MontGanAcum { get; set; }

        public decimal MontPerdDed { get; set; }

        public OperacionesconderivadosEntity() { _Version = "1.0"; }
    }
}
