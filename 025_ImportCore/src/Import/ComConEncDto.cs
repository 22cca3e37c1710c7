/*
 * Pairs an RFC string with a Conn string as one settable record.
 */
namespace ImportCore.Import
{
    public class ComConEncDto
    {
        public string RFC { get; set; }
        public string Conn { get; set; }
    }
}
