/*
 * Counts the transport sections set on a Carta Porte complement, and sends both the XML output and
 * the chain-string output through one shared CartaPorte20 method, told apart by a boolean flag.
 */
using Ionic.Zlib;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Counts how many of the four transport sections are non-null. For example, federal road
        /// plus air gives 2. It reads Complemento, CartaPorte and Mercancias without null checks.
        /// </summary>
        private int CantidadTransporte(Entities.Cfd40.Comprobante comprobante)
        {
            int e = 0;
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
                e++;
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                e++;
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                e++;
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                e++;
            return e;
        }

        private void GeneraXml_CartaPorte20(System.Xml.XmlTextWriter writer, Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, Entities.ConfiguracionEntity configuracion)
        {
            // Passes false together with the caller's writer.
            CartaPorte20(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        private void GeneraCadena_CartaPorte20(Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, Entities.ConfiguracionEntity configuracion)
        {
            // Passes true and a null writer, so the chain-string path reuses the same traversal.
            CartaPorte20(true, null, comprobante, cantidad_decimales, configuracion);
        }
    }
}
