/*
 * Holds a version string plus one slot for each of four CartaPorte models from separate
 * namespaces; the class does not tie Version to which slot is filled.
 */
using CFDLib.Entities.Complementos.CartaPorte;

namespace CFDLib.Entities.Complementos
{
	public class CLS_CartaPorte_Info
	{ 
		public string Version { get; set; }
		public CartaPorte.CartaPorte CartaPorte10 { get; set; }
		public CFDLib.Entities.Complementos.CartaPorte20.CartaPorte CartaPorte20 { get; set; }
		public CFDLib.Entities.Complementos.CartaPorte30.CartaPorte CartaPorte30 { get; set; }
		public CFDLib.Entities.Complementos.CartaPorte31.CartaPorte CartaPorte31 { get; set; }
	}
}
