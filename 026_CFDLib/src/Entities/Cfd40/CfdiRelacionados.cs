/*
 * Holds one relation type and its list of related CFDI entries; the list starts null.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Cfd40
{
    public class CfdiRelacionados
    {
        public string TipoRelacion { get; set; }
        public List<CfdiRelacionado> CfdiRelacionado { get; set; }
    }
}
