/*
 * Mortgage interest complement with two strings, CreditoDeInstFinanc and NumContrato, and five
 * decimal amounts such as SaldoInsoluto and PropDeducDelCredit. Tipo is fixed to
 * INTERESES_HIPOTECARIOS and Version starts at 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class IntereseshipotecariosEntity : IComplementoEntity
    {
        /// <summary>
        /// Keys for the fields; each string is the property name or a shortened form of it, such as
        /// MoTotIntNDevYP for MontTotIntNominalesDevYPag, and Clave has no matching property.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Versoin";
            public const string Clave = "NoRetencin";
            public const string CreditoDeInstFinanc = "CreditoDeInstFi";
            public const string SaldoInsoluto = "SaldoInsoluto";
            public const string PropDeducDelCredit = "PropDeducDelCre";
            public const string MontTotIntNominalesDev = "MontTotIntNomin";
            public const string MontTotIntNominalesDevYPag = "MoTotIntNDevYP";
            public const string MontTotIntRealPagDeduc = "MontTotIntRealP";
            public const string NumContrato = "NumContrato";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string CreditoDeInstFinanc { get; set; }

        public decimal SaldoInsoluto { get; set; }

        public decimal PropDeducDelCredit { get; set; }

        public decimal MontTotIntNominalesDev { get; set; }

        public decimal MontTotIntNominalesDevYPag { get; set; }

        public decimal MontTotIntRealPagDeduc { get; set; }

        public string NumContrato { get; set; }

        /// <summary>
        /// Presets only Version; amounts start at zero and strings at null.
        /// </summary>
        public IntereseshipotecariosEntity() { _Version = "1.0"; }
    }
}
