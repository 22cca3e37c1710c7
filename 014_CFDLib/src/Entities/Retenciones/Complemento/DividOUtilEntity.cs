/*
 * Holds one dividend detail: two string codes and six decimal amounts, which stay null or zero
 * until set.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class DividOUtilEntity
    {
        public string CveTipDivOUtil { get; set; }

        public decimal MontISRAcredRetMexico { get; set; }

        public decimal MontISRAcredRetExtranjero { get; set; }

        public decimal MontRetExtDivExt { get; set; }

        public string TipoSocDistrDiv { get; set; }

        public decimal MontISRAcredNal { get; set; }

        public decimal MontDivAcumNal { get; set; }

        public decimal MontDivAcumExt { get; set; }

        /// <summary>
        /// The constant names and values don't follow the properties: no constant is named
        /// CveTipDivOUtil, TipoDivOUtil holds "MontISRAcredRet", and the MontISRAcredRetExtranjero
        /// constant holds "ImporteExtranje". Pair properties with constants by how the reading code
        /// uses each one, not by how similar the names look.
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
        }
    }
}
