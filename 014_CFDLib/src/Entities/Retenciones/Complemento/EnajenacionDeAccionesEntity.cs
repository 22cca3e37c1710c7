/*
 * Complement of kind ENAJENACION_DE_ACCIONES with a contract string and separate Ganancia and
 * Perdida amounts, and Version starting at "1.0".
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class EnajenacionDeAccionesEntity : IComplementoEntity
    {
        private string _Version;
        public RetencionesEntity.TipoComplementos Tipo => RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES;

        public string Version { get => _Version; set => _Version = value; }

        public string ContratoIntermediacion { get; set; }

        public decimal Ganancia { get; set; }

        /// <summary>
        /// Ganancia and Perdida are independent and both start at zero, and nothing here requires
        /// one of them to stay zero.
        /// </summary>
        public decimal Perdida { get; set; }

        public EnajenacionDeAccionesEntity()
        {
            _Version = "1.0";
        }

        /// <summary>
        /// "ContratoInterme" is the first 15 characters of ContratoIntermediacion.
        /// </summary>
        public class FieldNames

        {
            public const string Version = "Version";
            public const string ContratoIntermediacion = "ContratoInterme";
            public const string Ganancia = "Ganancia";
            public const string Perdida = "Perdida";
            public const string Clave = "NoRetencin";
        }
    }
}
