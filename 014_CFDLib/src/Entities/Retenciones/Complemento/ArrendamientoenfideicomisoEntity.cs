/*
 * Holds one complement of kind ARRENDAMIENTO_EN_FIDEICOMISO: six decimal amounts, a description,
 * and a Version that the constructor sets to "1.0". Tipo always returns the same member, so code
 * holding this object as an IComplementoEntity in RetencionesEntity.Complementos can tell its
 * kind.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class ArrendamientoenfideicomisoEntity : IComplementoEntity
    {
        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo => RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO;

        public string Version { get => _Version; set => _Version = value; }

        public decimal PagProvEfecPorFiduc { get; set; }

        public decimal RendimFideicom { get; set; }

        public decimal DeduccCorresp { get; set; }

        public decimal MontTotRet { get; set; }

        public decimal MontResFiscDistFibras { get; set; }

        public decimal MontOtrosConceptDistr { get; set; }

        public string DescrMontOtrosConceptDistr { get; set; }

        public ArrendamientoenfideicomisoEntity()
        {
            _Version = "1.0";
        }

        /// <summary>
        /// Several values are the first 15 characters of the property name, for example
        /// PagProvEfecPorFiduc gives "PagProvEfecPorF", so use these constants rather than building
        /// names from properties; Clave has no matching property.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string PagProvEfecPorFiduc = "PagProvEfecPorF";
            public const string RendimFideicom = "RendimFideicom";
            public const string DeduccCorresp = "DeduccCorresp";
            public const string MontTotRet = "MontTotRet";
            public const string MontResFiscDistFibras = "MontResFiscDist";
            public const string MontOtrosConceptDistr = "MontOtrosConcep";
            public const string DescrMontOtrosConceptDistr = "DescrMontOtrosC";
            public const string Clave = "NoRetencin";
        }
    }
}
