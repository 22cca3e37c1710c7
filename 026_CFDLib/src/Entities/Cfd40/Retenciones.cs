/*
 * Wraps the list of withheld taxes, which is null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd40
{
    public class Retenciones
    {
        public List<Retencion> Retencion { get; set; }
    }
}
