// Stands in for CFDlibSerializer.Entities.Cfd40.c_TipoDeComprobante (SAT catalogue of voucher types).
namespace CFDlibSerializer.Entities.Cfd40
{
    public enum c_TipoDeComprobante { I, E, T, N, P }
}
