/*
 * Complement of kind INTERESES: three string fields, nominal and real interest amounts and a
 * Perdida amount, with Version starting at "1.0".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class InteresesEntity : IComplementoEntity
    {
        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo => RetencionesEntity.TipoComplementos.INTERESES;

        public string Version { get => _Version; set => _Version = value; }

        /// <summary>
        /// These three are strings, so whatever is written to them is stored as text with no
        /// checks.
        /// </summary>
        public string SistFinanciero { get; set; }

        public string RetiroAORESRetInt { get; set; }

        public string OperFinancDerivad { get; set; }

        public decimal MontIntNominal { get; set; }

        public decimal MontIntReal { get; set; }

        public decimal Perdida { get; set; }

        public InteresesEntity()
        {
            _Version = "1.0";
        }

        /// <summary>
        /// Several constant names don't match their properties: MontIntNominal goes with
        /// InteresNominal, MontIntReal with InteresReal, and OperFinancDerivad with
        /// OpFinancieraDerivada.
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
        }
    }
}
