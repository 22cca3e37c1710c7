/*
 * Writes the CartaPorte 2.0 complement of a Comprobante as nested cartaporte20 elements. The order
 * is the root attributes, then Ubicaciones, then Mercancias with each good followed by the
 * transport-mode elements, then FiguraTransporte. Every write goes through CfdiWriteStartElement,
 * CfdiWriteAttribute or CfdiWriteEndElement, and each call receives the same generar_cadena flag
 * and writer it was given. Which elements and attributes appear depends on which of the four
 * transport objects are non-null, on TranspInternac, and on blank or zero checks of optional
 * fields. Start and end calls are paired by hand, so the nesting is set entirely by call order.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities;
using Complementos = CFDLib.Entities.Complementos;

namespace CFDLib
{
    public partial class CFD40
    {
        #region CartaPorte20

        /// <summary>
        /// Reads comprobante.Complemento.CartaPorte20 and writes its content in one pass, with no
        /// return value. Mercancias is dereferenced with no null check, so it must be set whenever
        /// the method gets past the guard. CantidadDecimales sets the number of decimals for every
        /// value formatted with the decimales string built below. Values formatted with plain
        /// ToString, such as NumTotalMercancias, AnioModeloVM, NumPiezas and
        /// PesoGuiaIdentificacion, ignore that setting.
        /// </summary>
        public void CartaPorte20(bool generar_cadena, XmlTextWriter writer, Entities.Cfd40.Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Returns without writing anything when comprobante or its Complemento is null. The
            // missing CartaPorte20 case only returns when generar_cadena is false, so with
            // generar_cadena true the method goes on past this check.
            if (comprobante == null || comprobante.Complemento == null || (!generar_cadena && comprobante.Complemento.CartaPorte20 == null))
            {
                return;
            }

            // Standard numeric format "N" followed by the decimal count. For example,
            // CantidadDecimales 2 gives "N2", and 1234.5 then formats as "1,234.50" under a
            // culture that groups with commas and uses a point for decimals. The Replace(",", "")
            // applied to each formatted number turns that into "1234.50".
            var decimales = string.Format("N{0}", CantidadDecimales);

            // Opens the root element, which stays open until the final end call. All of its
            // attributes are written before Ubicaciones opens as its first child element.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CartaPorte");
            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte20.Version);
            // The enum member name becomes the attribute text, so renaming an enum member changes
            // the output.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte20.TranspInternac.ToString());
            // The three customs-related attributes are written only for an international
            // waybill (TranspInternac other than No). FraccionArancelaria further down follows
            // the same rule.
            if (comprobante.Complemento.CartaPorte20.TranspInternac != Complementos.CartaPorte20.CartaPorteTranspInternac.No)
            {
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte20.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte20.ViaEntradaSalida);
                CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte20.PaisOrigenDestino);
            }
            // TotalDistRec is written only when road (Autotransporte) or rail
            // (TransporteFerroviario) transport is present. Maritime-only and air-only waybills
            // leave it out. DistanciaRecorrida on destination locations follows the same rule.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte20.TotalDistRec.ToString(decimales).Replace(",",""));
            }
            // Ubicaciones
            if (comprobante.Complemento.CartaPorte20.Ubicaciones != null && comprobante.Complemento.CartaPorte20.Ubicaciones.Length != 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicaciones");

                foreach (var item in comprobante.Complemento.CartaPorte20.Ubicaciones)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicacion");
                    CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", item.TipoUbicacion.ToString());
                    // IDUbicacion is written only when at least one Mercancia has
                    // CantidadTransporta entries. Array.Exists throws ArgumentNullException on a
                    // null array, so Mercancias.Mercancia must be non-null whenever Ubicaciones
                    // has entries.
                    if (Array.Exists(comprobante.Complemento.CartaPorte20.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length != 0))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", item.IDUbicacion);
                    }
                    // RFCRemitenteDestinatario is always written, while the name that follows is
                    // written only when it is not blank.
                    CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", item.RFCRemitenteDestinatario);
                    if (!string.IsNullOrWhiteSpace(item.NombreRemitenteDestinatario))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", item.NombreRemitenteDestinatario);
                    }
                    // The comparison trims and upper-cases the RFC first, so " xexx010101000 "
                    // also matches. Only on a match are NumRegIdTrib and ResidenciaFiscal written,
                    // and they are written even if blank. The air shipper and FiguraTransporte
                    // further down use the same test.
                    if (!string.IsNullOrWhiteSpace(item.RFCRemitenteDestinatario) && item.RFCRemitenteDestinatario.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", item.NumRegIdTrib);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", item.ResidenciaFiscal);
                    }
                    // NumEstacion is written for rail, maritime or air transport, whether or not
                    // it is blank. For road-only transport it is left out.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null ||
                        comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null ||
                        comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", item.NumEstacion);
                    }
                    // This test looks only at NumEstacion and not at the transport mode. A
                    // road-only location with a non-blank NumEstacion still gets NombreEstacion,
                    // even though NumEstacion itself was not written.
                    if (!string.IsNullOrWhiteSpace(item.NumEstacion))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", item.NombreEstacion);
                    }
                    // NavegacionTrafico is written from its enum member name, and only when
                    // maritime transport is present.
                    if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", item.NavegacionTrafico.ToString());
                    }
                    // FechaHoraSalidaLlegada is written as the string it already holds; no date
                    // formatting happens here.
                    CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", item.FechaHoraSalidaLlegada);
                    // Decides whether TipoEstacion is written. Domestic example: TranspInternac No
                    // with only Autotransporte leaves it false, while adding TransporteAereo sets
                    // it true. International example: a location whose Domicilio.Pais is "MEX"
                    // sets it true whatever the transport mode, and one with Pais "USA" or no
                    // Domicilio leaves it false.
                    bool guardarTipoEstacion = false;
                    if (comprobante.Complemento.CartaPorte20.TranspInternac == Complementos.CartaPorte20.CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null ||
                            comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null ||
                            comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                        {
                            guardarTipoEstacion = true;
                        }
                    }
                    else if (item.Domicilio != null && item.Domicilio.Pais == "MEX")
                    {
                        guardarTipoEstacion = true;
                    }
                    if (guardarTipoEstacion)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", item.TipoEstacion);
                    }
                    // DistanciaRecorrida is written only on Destino locations, and only for road
                    // or rail transport. Origin locations and non-destination stops never carry
                    // it.
                    if (item.TipoUbicacion == Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino)
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", item.DistanciaRecorrida.ToString(decimales).Replace(",",""));
                        }
                    }
                    bool guardarDomicilioUbic = true;
                    // For rail transport, a location whose TipoEstacion is "02" is written without
                    // its address. Every other location writes its Domicilio when one is set.
                    if (item.TipoEstacion == "02" && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                    {
                        guardarDomicilioUbic = false;
                    }
                    // Domicilio
                    if (guardarDomicilioUbic && item.Domicilio != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        }
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);
                        // Closes Domicilio. It must come before the Ubicacion end call on the next
                        // line so that the address stays nested inside the location.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes the Ubicaciones wrapper after the last location.
                CfdiWriteEndElement(generar_cadena, writer);
            }
            // Mercancias
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancias");
            // Opens Mercancias, which stays open until after the transport-mode elements.
            // PesoBrutoTotal and UnidadPeso are always written.
            CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoBrutoTotal.ToString(decimales).Replace(",",""));
            CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte20.Mercancias.UnidadPeso);
            // PesoNetoTotal is written only for maritime or rail transport.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoNetoTotal.ToString(decimales).Replace(",",""));
            }
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte20.Mercancias.NumTotalMercancias.ToString());
            // CargoPorTasacion needs both air transport and a positive value. Zero or a negative
            // value is dropped even when TransporteAereo is set.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null && comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion > 0)
            {
                CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion.ToString(decimales).Replace(",",""));
            }
            // Each Mercancia becomes one element. Its attributes are written first, and its child
            // elements follow: Pedimentos, GuiasIdentificacion, CantidadTransporta and
            // DetalleMercancia.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length != 0)
            {
                foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.Mercancia)
                {
                    //Mercancia
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancia");
                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", item.BienesTransp);
                    // ClaveSTCC needs rail transport and a non-blank value. On a road-only waybill
                    // it is dropped even when filled in.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null && !string.IsNullOrWhiteSpace(item.ClaveSTCC))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", item.ClaveSTCC);
                    }
                    CfdiWriteAttribute(generar_cadena, writer, "Descripcion", item.Descripcion);
                    // Cantidad goes through the same N-format and comma strip. For example, 1500
                    // with 3 decimals becomes "1500.000".
                    CfdiWriteAttribute(generar_cadena, writer, "Cantidad", item.Cantidad.ToString(decimales).Replace(",",""));
                    CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", item.ClaveUnidad);
                    if (!string.IsNullOrWhiteSpace(item.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", item.Unidad);
                    }
                    // Dimensiones is written only when it is non-blank and road or air transport
                    // is present. Maritime-only and rail-only goods omit it.
                    if (!string.IsNullOrWhiteSpace(item.Dimensiones))
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", item.Dimensiones);
                        }
                    }
                    // MaterialPeligroso is written when its Specified flag is set, or when the
                    // value is Sí even without the flag. A value of No without the flag is not
                    // written.
                    if (item.MaterialPeligrosoSpecified || item.MaterialPeligroso == Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", item.MaterialPeligroso.ToString());
                    }
                    // For hazardous goods, CveMaterialPeligroso is written even when blank.
                    // Embalaje is written only if that key is non-blank, and DescripEmbalaje only
                    // if it is non-blank too.
                    if (item.MaterialPeligroso == Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "CveMaterialPeligroso", item.CveMaterialPeligroso);
                        if (!string.IsNullOrWhiteSpace(item.CveMaterialPeligroso))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Embalaje", item.Embalaje);
                            if (!string.IsNullOrWhiteSpace(item.DescripEmbalaje))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "DescripEmbalaje", item.DescripEmbalaje);
                            }
                        }
                    }
                    // PesoEnKg is always written, using the same decimal formatting as the other
                    // quantities.
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", item.PesoEnKg.ToString(decimales).Replace(",",""));
                    
                    // On an air waybill ValorMercancia is always written, even when it is zero.
                    // Otherwise it appears only when it is positive.
                    if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null || item.ValorMercancia>0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", item.ValorMercancia.ToString(decimales).Replace(",",""));
                    }
                    // On an air waybill Moneda is always written, even when blank. Otherwise it
                    // appears only when it is non-blank.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(item.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", item.Moneda);
                    }
                    // The tariff fraction is written only for an international waybill. The
                    // foreign-trade UUID is added only when goods leave the country (Salida) and a
                    // UUID is given.
                    if (comprobante.Complemento.CartaPorte20.TranspInternac != Complementos.CartaPorte20.CartaPorteTranspInternac.No)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", item.FraccionArancelaria);
                        if (comprobante.Complemento.CartaPorte20.EntradaSalidaMerc == Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Salida && !string.IsNullOrWhiteSpace(item.UUIDComercioExt))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", item.UUIDComercioExt);
                        }
                    }
                    // Pedimentos gets one wrapper element, with one Pedimento child per entry. It
                    // is skipped when the array is null or empty.
                    if (item.Pedimentos != null && item.Pedimentos.Length != 0)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimentos");
                        foreach (var ogDocRelacionado in item.Pedimentos)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimento");
                            CfdiWriteAttribute(generar_cadena, writer, "Pedimento", ogDocRelacionado.Pedimento);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Unlike Pedimentos, each guide becomes its own GuiasIdentificacion element
                    // with no wrapper around them. Its weight uses plain ToString rather than the
                    // decimales format, so its decimals are not set by CantidadDecimales.
                    if (item.GuiasIdentificacion != null && item.GuiasIdentificacion.Length != 0)
                    {
                        foreach (var GuiaIdentificacion in item.GuiasIdentificacion)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:GuiasIdentificacion");
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", GuiaIdentificacion.NumeroGuiaIdentificacion);
                            CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", GuiaIdentificacion.DescripGuiaIdentificacion);
                            CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", GuiaIdentificacion.PesoGuiaIdentificacion.ToString());
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    // CantidadTransporta rows are written only when Ubicaciones holds more than
                    // one Destino. With exactly one destination they are dropped even if filled
                    // in. Array.FindAll throws ArgumentNullException on a null array, so
                    // Ubicaciones must be non-null whenever a good has CantidadTransporta entries.
                    if (item.CantidadTransporta != null && item.CantidadTransporta.Length != 0)
                    {
                        if (Array.FindAll(comprobante.Complemento.CartaPorte20.Ubicaciones, x => x.TipoUbicacion == Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino).Length>1)
                        {
                            foreach (var CantidadTransporta in item.CantidadTransporta)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CantidadTransporta");
                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", CantidadTransporta.Cantidad.ToString(decimales).Replace(",",""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", CantidadTransporta.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", CantidadTransporta.IDDestino);
                                // CvesTransporte is added only when there is more than one
                                // Mercancia and CantidadTransporte(comprobante) returns more than
                                // 1. For example, two goods and a count of 2 write it, while a
                                // single good never does.
                                if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 1 && CantidadTransporte(comprobante) > 1)
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", CantidadTransporta.CvesTransporte);
                                }
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                    // On a maritime waybill every Mercancia must have DetalleMercancia set,
                    // because it is read with no null check. PesoBruto, PesoNeto and PesoTara are
                    // always written, while NumPiezas appears only when positive.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DetalleMercancia");
                        CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", item.DetalleMercancia.UnidadPesoMerc);
                        CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", item.DetalleMercancia.PesoBruto.ToString(decimales).Replace(",",""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", item.DetalleMercancia.PesoNeto.ToString(decimales).Replace(",",""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoTara", item.DetalleMercancia.PesoTara.ToString(decimales).Replace(",",""));
                        if (item.DetalleMercancia.NumPiezas > 0)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", item.DetalleMercancia.NumPiezas.ToString());
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes this Mercancia, after all of its child elements.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }
            // Autotransporte
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Autotransporte");
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.NumPermisoSCT);
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:IdentificacionVehicular");
                CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);
                CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());
                CfdiWriteEndElement(generar_cadena, writer);
                // The Seguros element is omitted when null. Inside it, the civil liability insurer
                // and policy are always written, while the environmental and cargo fields are each
                // written only when non-blank.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros != null)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Seguros");
                    CfdiWriteAttribute(generar_cadena, writer, "AseguraRespCivil", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraRespCivil);
                    CfdiWriteAttribute(generar_cadena, writer, "PolizaRespCivil", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaRespCivil);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "AseguraMedAmbiente", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PolizaMedAmbiente", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraCarga))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "AseguraCarga", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraCarga);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaCarga))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PolizaCarga", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaCarga);
                    }
                    // PrimaSeguro is written only when positive, so a zero premium is omitted.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(decimales).Replace(",",""));
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // Remolques gets one wrapper, with a Remolque child holding SubTipoRem and Placa
                // for each entry.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques != null && comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques.Length != 0)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolques");
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolque");
                        CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", item.SubTipoRem);
                        CfdiWriteAttribute(generar_cadena, writer, "Placa", item.Placa);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }
              // Maritimo
              if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteMaritimo");
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.PermSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.PermSCT);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPermisoSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPermisoSCT);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPolizaSeguro);
                }
                CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Matricula);
                CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumeroOMI);
                // A year of zero or less is treated as not given and left out.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc);
                }
                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(decimales).Replace(",",""));
                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoCarga);
                CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumCertITC);
                // Eslora, Manga and Calado are each written only when positive, so a zero value is
                // left out rather than written as 0.00.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora.ToString(decimales).Replace(",",""));
                }
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga.ToString(decimales).Replace(",",""));
                }
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado.ToString(decimales).Replace(",",""));
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.LineaNaviera))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.LineaNaviera);
                }
                CfdiWriteAttribute(generar_cadena, writer, "NombreAgenteNaviero", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAgenteNaviero);
                CfdiWriteAttribute(generar_cadena, writer, "NumAutorizacionNaviero", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumAutorizacionNaviero);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumViaje))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumViaje", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumViaje);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumConocEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumConocEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumConocEmbarc);
                }
                // Maritime containers are written directly inside TransporteMaritimo, one
                // Contenedor each, with no wrapper. They carry MatriculaContenedor, TipoContenedor
                // and an optional NumPrecinto.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor.Length != 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", item.MatriculaContenedor);
                        CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", item.TipoContenedor);
                        if (!string.IsNullOrWhiteSpace(item.NumPrecinto))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", item.NumPrecinto);
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }
            // Aereo
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteAereo");
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPermisoSCT);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro);
                }
                CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumeroGuia);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato);
                }
                CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.CodigoTransportista);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador);
                }
                // The foreign shipper fields are written only when the trimmed, upper-cased
                // RFCEmbarcador matches, and they are written even if blank.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador) && comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador.Trim().ToUpper() == "XEXX010101000")
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreEmbarcador);
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }
            // Ferroviario
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteFerroviario");
                CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.TipoDeServicio);
                CfdiWriteAttribute(generar_cadena, writer, "TipoDeTrafico", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.TipoDeTrafico);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                }
                // Each right of way becomes its own DerechosDePaso element with no wrapper.
                // KilometrajePagado uses the decimales format.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso.Length != 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DerechosDePaso");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", item.TipoDerechoDePaso);
                        CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", item.KilometrajePagado.ToString(decimales).Replace(",",""));
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                // Each rail car becomes a Carro element holding its own Contenedor children. These
                // rail containers carry TipoContenedor and two weights, and unlike maritime
                // containers they have no MatriculaContenedor.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro.Length != 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Carro");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", item.TipoCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", item.MatriculaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", item.GuiaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", item.ToneladasNetasCarro.ToString(decimales).Replace(",",""));
                        if (item.Contenedor != null && item.Contenedor.Length != 0)
                        {
                            foreach (var c in item.Contenedor)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                                CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", c.TipoContenedor);
                                CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", c.PesoContenedorVacio.ToString(decimales).Replace(",",""));
                                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", c.PesoNetoMercancia.ToString(decimales).Replace(",",""));
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }
            // Closes Mercancias. This makes the four transport-mode elements children of
            // Mercancias, while FiguraTransporte, which follows, is a sibling of Mercancias under
            // the root.
            CfdiWriteEndElement(generar_cadena, writer);
            //Figura
            if (comprobante.Complemento.CartaPorte20.FiguraTransporte != null && comprobante.Complemento.CartaPorte20.FiguraTransporte.Length != 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:FiguraTransporte");
                foreach (var item in comprobante.Complemento.CartaPorte20.FiguraTransporte)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TiposFigura");
                    CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", item.TipoFigura);
                    if (!string.IsNullOrWhiteSpace(item.RFCFigura))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", item.RFCFigura);
                    }
                    if (!string.IsNullOrWhiteSpace(item.NumLicencia))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", item.NumLicencia);
                    }
                    if (!string.IsNullOrWhiteSpace(item.NombreFigura))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", item.NombreFigura);
                    }
                    if (!string.IsNullOrWhiteSpace(item.RFCFigura) && item.RFCFigura.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", item.NumRegIdTribFigura);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", item.ResidenciaFiscalFigura);
                    }
                    // Each PartesTransporte entry becomes its own element with no wrapper around
                    // them.
                    if (item.PartesTransporte != null && item.PartesTransporte.Length != 0)
                    {
                        foreach (var PartesTransporte in item.PartesTransporte)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:PartesTransporte");
                            CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", PartesTransporte.ParteTransporte);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    // The figure's address uses the same rules as a location address,
                    // blank-skipped fields plus Estado, Pais and CodigoPostal always written, but
                    // without the rail TipoEstacion exception.
                    if (item.Domicilio != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        }
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        }
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes the FiguraTransporte wrapper after the last TiposFigura.
                CfdiWriteEndElement(generar_cadena, writer);
            }
            
            // Every earlier start call has its matching end above, so this call closes the root.
            // An unbalanced pair anywhere would make it close the wrong element.
            CfdiWriteEndElement(generar_cadena, writer);//cartaporte20:CartaPorte
        }
        #endregion
    }
}
