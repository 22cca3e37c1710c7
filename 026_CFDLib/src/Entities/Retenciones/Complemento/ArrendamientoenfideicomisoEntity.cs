/*
 * Holds the amounts of one trust-lease withholding complement as decimals, plus a free-text
 * description of other distributed concepts. Tipo is read-only and always reports
 * ARRENDAMIENTO_EN_FIDEICOMISO, while Version is settable and the constructor presets it to 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class ArrendamientoenfideicomisoEntity : IComplementoEntity
    {
        /// <summary>
        /// Keys for the fields; several are shortened forms of the property names, such as
        /// PagProvEfecPorF, and Clave has no matching property in this class.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";
            public const string PagProvEfecPorFiduc = "PagProvEfecPorF";
            public const string RendimFideicom = "RendimFideicom";
            public const string DeduccCorresp = "DeduccCorresp";
            public const string MontTotRet = "MontTotRet";
            public const string MontResFiscDistFibras = "MontResFiscDist";
            public const string MontOtrosConceptDistr = "MontOtrosConcep";
            public const string DescrMontOtrosConceptDistr = "DescrMontOtrosC";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public decimal PagProvEfecPorFiduc { get; set; }

        public decimal RendimFideicom { get; set; }

        public decimal DeduccCorresp { get; set; }

        public decimal MontTotRet { get; set; }

        public decimal MontResFiscDistFibras { get; set; }

        public decimal MontOtrosConceptDistr { get; set; }

        public string DescrMontOtrosConceptDistr { get; set; }

        /// <summary>
        /// Presets Version only; the amounts stay at decimal zero and the description stays null.
        /// </summary>
        public ArrendamientoenfideicomisoEntity() { _Version = "1.0"; }
    }
}
