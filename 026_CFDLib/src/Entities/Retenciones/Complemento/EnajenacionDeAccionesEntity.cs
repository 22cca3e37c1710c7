/*
 * Complement of kind ENAJENACION_DE_ACCIONES: the intermediation contract as a string and Ganancia
 * and Perdida as decimals. Version starts at 1.0 and can be replaced, while Tipo is fixed.
 */
using System;
using System.Xml.Serialization;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class EnajenacionDeAccionesEntity : IComplementoEntity
    {
        public class FieldNames
        {
            public const string Version = "Version";
            public const string ContratoIntermediacion = "ContratoInterme";
            public const string Ganancia = "Ganancia";
            public const string Perdida = "Perdida";
            public const string Clave = "NoRetencin";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string ContratoIntermediacion { get; set; }

        public decimal Ganancia { get; set; }

        public decimal Perdida { get; set; }

        /// <summary>
        /// Only Version is preset; Ganancia and Perdida start at zero and the contract at null.
        /// </summary>
        public EnajenacionDeAccionesEntity() { _Version = "1.0"; }
    }
}
