/*
 * Counts the transport sections set on a version 3.0 carta porte, and routes both the XML and the
 * cadena generation for version 3.1 through the one shared CartaPorte31 routine.
 */
namespace CFDLib
{
    public partial class CFD40
    {
		
        /// <summary>
        /// Returns 0 to 4, one per non-null transport section; for example, Autotransporte and
        /// TransporteAereo set gives 2. Complemento, CartaPorte30 and Mercancias are read without
        /// checks, so all must be non-null.
        /// </summary>
        private int CantidadTransporte30(CFDLib.Entities.Cfd33.Comprobante comprobante)
        {
            int tmpout = 0;
            if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null)
            {
                tmpout += 1;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null)
            {
                tmpout += 1;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
            {
                tmpout += 1;
            }
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
            {
                tmpout += 1;
            }
            return tmpout;
        }



        private void GeneraXml_CartaPorte31(System.Xml.XmlTextWriter writer, CFDLib.Entities.Cfd40.Comprobante comprobante, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // False selects the XML path, writing through the given writer.
            CartaPorte31(false, writer, comprobante, configuracion);
        }

        private void GeneraCadena_CartaPorte31(CFDLib.Entities.Cfd40.Comprobante comprobante, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // True selects the cadena path, so no writer is passed.
            CartaPorte31(true, null, comprobante, configuracion);
        }

		
    }
		
}
