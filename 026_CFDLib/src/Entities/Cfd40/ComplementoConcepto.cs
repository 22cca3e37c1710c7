/*
 * Carries the third-party complement for one concept, null until assigned.
 */
using CFDLib.Entities.Complementos.PagoTerceros;

namespace CFDLib.Entities.Cfd40
{
    public class ComplementoConcepto
    {
        public CLS_PorCuentadeTerceros PorCuentadeTerceros { get; set; }
    }
}
