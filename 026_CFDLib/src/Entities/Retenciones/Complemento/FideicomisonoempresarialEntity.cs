/*
 * Non-business trust complement composed of three child entities, for inflows, outflows and the
 * trust's withholding; each stays null until assigned, so readers must check before descending
 * into it. Tipo is fixed to FIDEICOMISO_NO_EMPRESARIAL and Version starts at 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class FideicomisonoempresarialEntity : IComplementoEntity
    {
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public IngresosOEntradasEntity IngresosOEntradas { get; set; }

        public DeduccOSalidasEntity DeduccOSalidas { get; set; }

        public RetEfectFideicomisoEntity RetEfectFideicomiso { get; set; }

        public FideicomisonoempresarialEntity() { _Version = "1.0"; }
    }
}
