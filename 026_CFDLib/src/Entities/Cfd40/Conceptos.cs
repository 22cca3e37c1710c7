/*
 * Wraps the document's list of concepts, which is null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd40
{
    public class Conceptos
    {
        public List<Concepto> Concepto { get; set; }
    }
}
