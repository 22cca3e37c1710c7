/*
 * Counts the transport sections on a waybill's goods and sends both XML writing and chain building
 * through one shared CartaPorte20 routine, told apart by a boolean flag.
 */
using System.Xml;
using CFDLib;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Returns 0 to 4, one per transport section present; for example, federal road plus air
        /// gives 2. It reads Complemento, CartaPorte and Mercancias without null checks.
        /// </summary>
        private int CantidadTransporte(Comprobante comprobante)
        {
            var result = 0;

            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null) { result++; }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null) { result++; }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null) { result++; }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null) { result++; }

            return result;
        }

        /// <summary>
        /// Writer path: passes false along with the given writer.
        /// </summary>
        private void GeneraXml_CartaPorte20(XmlTextWriter writer, Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
            => CartaPorte20(false, writer, comprobante, cantidad_decimales, configuracion);

        /// <summary>
        /// Chain path: passes true and a null writer.
        /// </summary>
        private void GeneraCadena_CartaPorte20(Comprobante comprobante, short cantidad_decimales, ConfiguracionEntity configuracion)
            => CartaPorte20(true, null, comprobante, cantidad_decimales, configuracion);
    }
}
