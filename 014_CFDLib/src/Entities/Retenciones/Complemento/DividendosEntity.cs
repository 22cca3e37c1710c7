/*
 * Complement of kind DIVIDENDOS that holds a DividOUtilEntity and a RemanenteEntity, both null
 * until assigned, with Version starting at "1.0".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DividendosEntity : IComplementoEntity
    {
        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo => RetencionesEntity.TipoComplementos.DIVIDENDOS;

        public string Version { get => _Version; set => _Version = value; }

        public DividOUtilEntity DividOUtil { set; get; }

        public RemanenteEntity Remanente { set; get; }

        public DividendosEntity()
        {
            _Version = "1.0";
        }

        /// <summary>
        /// Only Version and Clave have constants here, while DividOUtilEntity carries its own
        /// table.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";
        }
    }
}
