/*
 * Counts the transport sections set on a comprobante's CartaPorte goods, and sends both the XML
 * path and the cadena path through one shared CartaPorte20 routine, told apart by a boolean.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Catalogs;
using CFDLib.Helpers;

namespace CFDLib
{
    public partial class CFD33 
    {
        /// <summary>
        /// Adds one for each of the four transport sections that is not null, so the result is 0 to
        /// 4; with only AutotransporteFederal and TransporteAereo set, it returns 2.
        /// </summary>
        private int CantidadTransporte(Comprobante comprobante)
        {
			int cantidad = 0;

			if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
				cantidad++;
			if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
				cantidad++;
			if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
				cantidad++;
			if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
				cantidad++;

			return cantidad;
		}

		private void GeneraXml_CartaPorte20(System.Xml.XmlTextWriter writer, Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
		{
			this.CartaPorte20(false, writer, comprobante, cantidad_decimales, configuracion);
		}

		private void GeneraCadena_CartaPorte20(Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
		{
			// The cadena path passes true and a null writer, so CartaPorte20 receives no writer on
			// this call.
			this.CartaPorte20(true, null, comprobante, cantidad_decimales, configuracion);
		}
      
    }
}
