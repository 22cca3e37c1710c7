/*
 * Holds the dividend or profit details used by DividendosEntity: a CveTipDivOUtil string, a
 * TipoSocDistrDiv string and six decimal amounts, all auto-properties with no checks, so strings
 * start as null and amounts as zero.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DividOUtilEntity
    {
        /// <summary>
        /// Keys for the fields; the constant names do not always line up with the property names,
        /// for example CveTipDivOUtil is reached through the constant TipoDivOUtil.
        /// </summary>
        public class FieldNames
        {
            public const string TipoDivOUtil = "MontISRAcredRet";
            public const string MontISRAcredRetMexico = "MontISRAcrRetEx";
            public const string MontISRAcredRetExtranjero = "ImporteExtranje";
            public const string MontRetExtDivExt = "MontRetExtDivEx";
            public const string TipoSocDistrDiv = "TipoSocDistrDiv";
            public const string MontISRAcredNal = "MontISRAcredNal";
            public const string MontDivAcumNal = "MontDivAcumNal";
            public const string MontDivAcumExt = "MontDivAcumExt";

            public FieldNames() { }
        }

        public string CveTipDivOUtil { get; set; }

        public decimal MontISRAcredRetMexico { get; set; }

        public decimal MontISRAcredRetExtranjero { get; set; }

        public decimal MontRetExtDivExt { get; set; }

        public string TipoSocDistrDiv { get; set; }

        public decimal MontISRAcredNal { get; set; }

        public decimal MontDivAcumNal { get; set; }

        public decimal MontDivAcumExt { get; set; }

        public DividOUtilEntity() { }
    }
}
