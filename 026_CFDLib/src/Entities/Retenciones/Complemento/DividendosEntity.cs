/*
 * Dividend complement that groups a DividOUtilEntity and a RemanenteEntity; both start as null,
 * Version starts at 1.0, and Tipo always reports DIVIDENDOS.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DividendosEntity : IComplementoEntity
    {
        /// <summary>
        /// Only Version and Clave have keys; the nested entities carry their own FieldNames.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.DIVIDENDOS; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public DividOUtilEntity DividOUtil { get; set; }

        public RemanenteEntity Remanente { get; set; }

        public DividendosEntity() { _Version = "1.0"; }
    }
}
