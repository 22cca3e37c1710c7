/*
 * Counts which transport kinds a Carta Porte 2.0 complement carries, and sends Carta Porte 3.0
 * generation through the shared CartaPorte30 routine, either with the flag false and an XML writer
 * or with the flag true and no writer.
 */
using System.Xml;
using System.Xml.Serialization;
using Evrera.Crypto;
using CFDLib.Entities.Catalogos;

using CFDLib.DataAccess;
using CFDLib.Operations;

// parches
using CFDLib.Complementos;
using CFDLib.Entities.Common;
using LibQ.Api.Dto;
using LibQ.Api.Services;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Returns 0 to 4, one for each non-null transport section; a road-plus-air shipment gives
        /// 2. Complemento, CartaPorte20 and Mercancias are dereferenced unchecked, so they must be
        /// set.
        /// </summary>
        private int CantidadTransporte20(Entities.Cfd33.Comprobante comprobante)
        {
            int i = 0;
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
                i++;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                i++;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                i++;
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                i++;

            return i;
        }

        /// <summary>
        /// Genera el XML-CFDI de carta porte 3.0
        /// </summary>
        private void GeneraXml_CartaPorte30(XmlTextWriter writer, Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, Entities.ConfiguracionEntity configuracion)
        {
            CartaPorte30(false, writer, comprobante, cantidad_decimales, configuracion);
        }

        private void GeneraCadena_CartaPorte30(Entities.Cfd40.Comprobante comprobante, short cantidad_decimales, Entities.ConfiguracionEntity configuracion)
        {
            // Same routine as the XML path, but with the flag set and a null writer.
            CartaPorte30(true, null, comprobante, cantidad_decimales, configuracion);
        }

    }
}
