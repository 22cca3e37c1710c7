namespace ImportCore.Import
{
    /// <summary>
    /// A grouping of imported documents (book gAgrupaciones): Source is the origin
    /// ("Clientes", "Proveedores", ...) and TypeCFDI the lower-case voucher type.
    /// </summary>
    public class AroupingsDto
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Source { get; set; }
        public string TypeCFDI { get; set; }
    }
}
