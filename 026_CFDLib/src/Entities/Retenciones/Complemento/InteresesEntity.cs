/*
 * Interest complement with three strings, SistFinanciero, RetiroAORESRetInt and OperFinancDerivad,
 * and three decimal amounts for nominal interest, real interest and loss. Tipo is fixed to
 * INTERESES and Version starts at 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class InteresesEntity : IComplementoEntity
    {
        /// <summary>
        /// Several key constants are named differently from the properties they pair with:
        /// InteresNominal goes with MontIntNominal, InteresReal with MontIntReal and
        /// OpFinancieraDerivada with OperFinancDerivad.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string SistFinanciero = "Sistemafinancie";
            public const string RetiroAORESRet = "RetiroAORESRetI";
            public const string OpFinancieraDerivada = "Operacinderivad";
            public const string InteresNominal = "InteresNominal";
            public const string InteresReal = "Interesreal";
            public const string Perdida = "Perdida";
            public const string Clave = "NoRetencin";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.INTERESES; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string SistFinanciero { get; set; }

        public string RetiroAORESRetInt { get; set; }

        public string OperFinancDerivad { get; set; }

        public decimal MontIntNominal { get; set; }

        public decimal MontIntReal { get; set; }

        public decimal Perdida { get; set; }

        public InteresesEntity() { _Version = "1.0"; }
    }
}
