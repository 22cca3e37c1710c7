/*
 * Holds one configuration row read by GetBloq; TAB_ENC names the table later queried.
 */
namespace ImportCore.SQL
{
    public class DBConfBloqDto
    {
        public int CVE_BLOQ { get; set; }
        public string DES_BLOQ { get; set; }
        public int FOL_ACT { get; set; }
        public string TAB_ENC { get; set; }
        public string TAB_DET { get; set; }
    }
}
