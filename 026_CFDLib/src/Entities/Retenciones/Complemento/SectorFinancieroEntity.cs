/*
 * Financial-sector complement holding three strings, IdFideicom, NomFideicom and DescripFideicom,
 * all null until set. Tipo is fixed to SECTOR_FINANCIERO, and the constructor presets Version to
 * 1.0, which callers may overwrite.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class SectorFinancieroEntity : IComplementoEntity
    {
        /// <summary>
        /// Keys for the fields; the three trust keys equal the property names.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencion";
            public const string IdFideicom = "IdFideicom";
            public const string NomFideicom = "NomFideicom";
            public const string DescripFideicom = "DescripFideicom";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string IdFideicom { get; set; }

        public string NomFideicom { get; set; }

        public string DescripFideicom { get; set; }

        public SectorFinancieroEntity() { _Version = "1.0"; }
    }
}
