/*
 * Complement of kind FIDEICOMISO_NO_EMPRESARIAL that groups an income part, an outflow part and a
 * RetEfectFideicomisoEntity, with Version starting at "1.0".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class FideicomisonoempresarialEntity : IComplementoEntity
    {
        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo => RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL;

        public string Version { get => _Version; set => _Version = value; }

        /// <summary>
        /// All three parts start null and must be assigned before their members are read or
        /// written.
        /// </summary>
        public IngresosOEntradasEntity IngresosOEntradas { get; set; }

        public DeduccOSalidasEntity DeduccOSalidas { get; set; }

        public RetEfectFideicomisoEntity RetEfectFideicomiso { get; set; }

        public FideicomisonoempresarialEntity()
        {
            _Version = "1.0";
        }

        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";
        }
    }
}
