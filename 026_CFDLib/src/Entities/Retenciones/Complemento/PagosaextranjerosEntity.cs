/*
 * Payments-abroad complement with a string EsBenefEfectDelCobro and two child entities,
 * PEBeneficiarioEntity and PENoBeneficiarioEntity; both children start as null and are set
 * independently of each other and of the string. Tipo is fixed to PAGOS_A_EXTRANJEROS and Version
 * starts at 1.0.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class PagosaextranjerosEntity : IComplementoEntity
    {
        public class FieldNames
        {
            public const string Version = "Version";
            public const string EsBenefEfectDelCobro = "EsBenefEfectDelCobro";
            public const string Clave = "NoRetencin";

            public FieldNames() { }
        }

        private string _Version;

        public string Version { get { return _Version; } set { _Version = value; } }

        public string EsBenefEfectDelCobro { get; set; }

        public PEBeneficiarioEntity Beneficiario { get; set; }

        public PENoBeneficiarioEntity NoBeneficiario { get; set; }

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS; } }

        public PagosaextranjerosEntity() { _Version = "1.0"; }
    }
}
