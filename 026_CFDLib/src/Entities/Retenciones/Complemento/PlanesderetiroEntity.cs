/*
 * Retirement-plan complement holding three strings, SistemaFinanc, HuboRetirosAnioInmAntPer and
 * HuboRetirosAnioInmAnt, and six decimal amounts. Tipo is fixed to PLANES_DE_RETIRO and Version
 * starts at 1.0; nothing else is preset, so strings start as null and amounts as zero.
 */
using System;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class PlanesderetiroEntity : IComplementoEntity
    {
        /// <summary>
        /// Keys for the fields; most are the property name cut short, such as MontTotAportAni, and
        /// the two HuboRetiros properties use the keys HuRetAnioAntPer and HuRetAnioInmAnt. The
        /// SistemaFinanc property is reached through the constant SistemafFinanc, and Clave has no
        /// matching property.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string Clave = "NoRetencin";
            public const string SistemafFinanc = "SistemaFinanc";
            public const string MontTotAportAnioInmAnterior = "MontTotAportAni";
            public const string MontIntRealesDevengAniooInmAnt = "MontIntRealesDe";
            public const string HuboRetirosAnioInmAntPer = "HuRetAnioAntPer";
            public const string MontTotRetiradoAnioInmAntPer = "MontTotRetAnInA";
            public const string MontTotExentRetiradoAnioInmAnt = "MontTotExentRet";
            public const string MontTotExedenteAnioInmAnt = "MontTotExedente";
            public const string HuboRetirosAnioInmAnt = "HuRetAnioInmAnt";
            public const string MontTotRetiradoAnioInmAnt = "MontTotRetirado";

            public FieldNames() { }
        }

        private string _Version;

        public RetencionesEntity.TipoComplementos Tipo
        { get { return RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO; } }

        public string Version { get { return _Version; } set { _Version = value; } }

        public string SistemaFinanc { get; set; }

        public decimal MontTotAportAnioInmAnterior { get; set; }

        public decimal MontIntRealesDevengAniooInmAnt { get; set; }

        public string HuboRetirosAnioInmAntPer { get; set; }

        public decimal MontTotRetiradoAnioInmAntPer { get; set; }

        public decimal MontTotExentRetiradoAnioInmAnt { get; set; }

        public decimal MontTotExedenteAnioInmAnt { get; set; }

        public string HuboRetirosAnioInmAnt { get; set; }

        public decimal MontTotRetiradoAnioInmAnt { get; set; }

        public PlanesderetiroEntity() { _Version = "1.0"; }
    }
}
