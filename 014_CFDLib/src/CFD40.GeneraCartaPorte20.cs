/*
 * Counts the transport modes declared in a carta porte's goods section, and sends both XML writing
 * and cadena building through the shared CartaPorte20 routine, chosen by its generar_cadena flag.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using System.Xml;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Returns a count from 0 to 4, one per transport object that is present. For example, road
        /// plus air gives 2. Complemento, CartaPorte and Mercancias are dereferenced without null
        /// checks.
        /// </summary>
        private int CantidadTransporte(Comprobante comprobante)
        {
            int num = 0;
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
            {
                num++;
            }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
            {
                num++;
            }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                num++;
            }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                num++;
            }
            return num;
        }

        private void GeneraXml_CartaPorte20(XmlTextWriter writer, Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            CartaPorte20(generar_cadena: false, writer, comprobante, cantidad_decimales, configuracion);
        }

        /// <summary>
        /// Passes a null writer with generar_cadena true, while the XML variant supplies its writer
        /// with the flag false.
        /// </summary>
        private void GeneraCadena_CartaPorte20(Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
        {
            CartaPorte20(generar_cadena: true, null, comprobante, cantidad_decimales, configuracion);
        }
    }
}
