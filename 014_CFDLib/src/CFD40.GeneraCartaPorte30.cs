/*
 * Counts the transport sections of a version 2.0 carta porte, and sends both version 3.0 outputs
 * through one shared CartaPorte30 routine, chosen by a boolean flag.
 */
using CFDLib.Entities;
using Cryptography;
using Ionic.Zip;
using System.Xml;
using CFDLib.Entities.Cfd40;

namespace CFDLib
{
	public partial class CFD40
	{
		/// <summary>
		/// Returns 0 to 4, one per non-null section; for example, Autotransporte plus
		/// TransporteAereo gives 2. Complemento, CartaPorte20 and Mercancias must be non-null.
		/// </summary>
		internal int CantidadTransporte20(Entities.Cfd33.Comprobante comprobante)
		{
			int resultado = 0;

			if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
			{
				resultado++;
			}
			if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
			{
				resultado++;
			}
			if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
			{
				resultado++;
			}
			if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
			{
				resultado++;
			}

			return resultado;
		}

		private void GeneraXml_CartaPorte30(XmlTextWriter writer, Entities.Cfd40.Comprobante comprobante, ConfiguracionEntity configuracion)
		{
			CartaPorte30(false, writer, comprobante, configuracion);
		}

		/// <summary>
		/// Passes true with a null writer, so the shared routine runs with no XmlTextWriter in this
		/// mode.
		/// </summary>
		private void GeneraCadena_CartaPorte30(Entities.Cfd40.Comprobante comprobante, ConfiguracionEntity configuracion)
		{
			CartaPorte30(true, null, comprobante, configuracion);
		}
	}
}
