/*
 * Wraps the list of transferred taxes, which is null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd40
{
    public class Traslados
    {
        public List<Traslado> Traslado { get; set; }
    }
}
