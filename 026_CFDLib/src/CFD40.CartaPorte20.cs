/*
 * Writes the Carta Porte 2.0 complement of a CFDI 4.0 voucher by walking
 * comprobante.Complemento.CartaPorte20 and emitting elements and attributes through
 * CfdiWriteStartElement, CfdiWriteAttribute and CfdiWriteEndElement, passing generar_cadena and
 * writer unchanged to every call. Output follows a fixed order: the root attributes, the
 * Ubicaciones list, then the Mercancias node with each Mercancia followed by whichever road, sea,
 * air or rail node is set, and finally FiguraTransporte. Nesting comes only from call order, so
 * each start call is paired with an end call, and moving either one changes the tree. Which
 * transport nodes are non-null decides many optional attributes across every section. All
 * formatted decimals share one number format built from CantidadDecimales.
 */
using System;
using CFDLib.Entities;

namespace CFDLib
{
    public partial class CFD40
    {
        
        /// <summary>
        /// Genera el Complemento Carta Porte 2.0 del XML 4.0
        /// </summary>
        /// <param name="generar_cadena">Chequeo si es para el XML o la Cadena Original del Complemento</param>
        /// <param name="writer">Manejador de salida del XML</param>
        /// <param name="comprobante">Comprobante</param>
        /// <param name="CantidadDecimales">Cantidad de decimales que debe aparecer</param>
        /// <param name="configuracion">Configuración</param>
        public void CartaPorte20(bool generar_cadena, System.Xml.XmlTextWriter writer, CFDLib.Entities.Cfd40.Comprobante comprobante, short CantidadDecimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // A missing CartaPorte20 stops the method here in both output modes.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte20 == null)
                return;

            // Builds a standard .NET numeric format such as "N2" from CantidadDecimales, and every
            // formatted decimal below uses it and then strips commas. With CantidadDecimales 2 and
            // a culture that groups with commas, 1234.5 becomes "1,234.50", and the Replace turns
            // it into "1234.50". The "N" format rounds to the given number of digits.
            string formato_numero = string.Format("N{0}", CantidadDecimales);


            // Opens the root element, which stays open through every section below and is closed
            // by the last end call at the bottom of the method. Each later start must therefore be
            // balanced by its own end before that point.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CartaPorte");

            // Version is written as stored, with no formatting or default.
            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte20.Version);
            // The enum's ToString yields the member name, so the attribute carries the member's
            // literal text, for example Sí or No.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte20.TranspInternac.ToString());
            // Only when international transport is Sí are the entry/exit direction, the entry/exit
            // route and the origin/destination country written. For No, all three are left out
            // whatever their values.
            if (comprobante.Complemento.CartaPorte20.TranspInternac == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí)
            {
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte20.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte20.ViaEntradaSalida);
                CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte20.PaisOrigenDestino);
            }

            // Mercancias is dereferenced here without a null check, so the complement must carry a
            // Mercancias object for the method to get past this point. TotalDistRec is written
            // only for road or rail transport, so a sea-only or air-only shipment omits it even
            // when it holds a value.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte20.TotalDistRec.ToString(formato_numero).Replace(",", ""));
            }


            // The Ubicaciones wrapper and every Ubicacion inside it are skipped when the array is
            // null or empty, so no empty wrapper element is produced.
            if (comprobante.Complemento.CartaPorte20.Ubicaciones != null && comprobante.Complemento.CartaPorte20.Ubicaciones.Length > 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicaciones");

                foreach (var u in comprobante.Complemento.CartaPorte20.Ubicaciones)
                {
                    // Attributes inside each Ubicacion appear in the order of the calls below, so
                    // moving a CfdiWriteAttribute call changes where that attribute appears in the
                    // output.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicacion");

                    CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", u.TipoUbicacion.ToString());

                    // Checks whether any goods item has a non-empty CantidadTransporta list. The
                    // result depends only on the goods array and not on u, so it is the same for
                    // every location. Array.Exists throws ArgumentNullException if Mercancia is
                    // null. Example: goods A with no CantidadTransporta and goods B with one entry
                    // make this true, so every location writes IDUbicacion.
                    bool hay_cantidades = Array.Exists<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia>(comprobante.Complemento.CartaPorte20.Mercancias.Mercancia, (x) => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0);

                    if (hay_cantidades)
                    {
                        // IDUbicacion is passed without a blank check when quantities exist. It is
                        // omitted otherwise, even if the location holds one.
                        CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", u.IDUbicacion);
                    }

                    // RFCRemitenteDestinatario is passed for every location with no blank check,
                    // unlike the name written right after it.
                    CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", u.RFCRemitenteDestinatario);                    
                    if (!string.IsNullOrWhiteSpace(u.NombreRemitenteDestinatario))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", u.NombreRemitenteDestinatario);
                    }
                    // The RFC is trimmed and upper-cased before it is compared with the fixed
                    // value, so " xexx010101000 " also matches. Only then are the foreign tax
                    // registration number and tax residence written, and both are passed as stored
                    // without a blank check.
                    if (!string.IsNullOrWhiteSpace(u.RFCRemitenteDestinatario) && u.RFCRemitenteDestinatario.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", u.NumRegIdTrib);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", u.ResidenciaFiscal);
                    }


                    // NumEstacion is written whenever the shipment uses rail, sea or air, even if
                    // the location's value is blank. Road-only shipments never get it here.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", u.NumEstacion);
                    }
                    // NombreEstacion depends only on NumEstacion having text, not on the transport
                    // type. A road-only shipment whose location holds a NumEstacion therefore
                    // writes the station name without the station number.
                    if (!string.IsNullOrWhiteSpace(u.NumEstacion))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", u.NombreEstacion);
                    }


                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                    {
                        // The enum's member name is written, for maritime shipments only.
                        CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", u.NavegacionTrafico.ToString());
                    }
                    // The departure/arrival date-time is written for every location as the stored
                    // string, with no parsing or reformatting.
                    CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", u.FechaHoraSalidaLlegada);


                    // Decides whether TipoEstacion is written. Domestic shipments (TranspInternac
                    // No) need rail, sea or air. International ones need the location's own
                    // Domicilio with Pais equal to "MEX", whatever the transport type. Example: on
                    // an international road shipment, a location whose Domicilio.Pais is "MEX"
                    // writes TipoEstacion, while one with Pais "USA" does not.
                    bool agrega_estacion = false;
                    if (comprobante.Complemento.CartaPorte20.TranspInternac == Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.No)
                    {
                        if (
                                comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null
                           )
                        {
                            agrega_estacion = true;
                        }
                    }
                    else
                    {
                        // The country comparison is exact and case-sensitive with no trimming, so
                        // " MEX" or "mex" does not count. A location with no Domicilio never
                        // qualifies in this branch.
                        if (u.Domicilio != null && u.Domicilio.Pais == "MEX")
                        {
                            agrega_estacion = true;
                        }
                    }

                    if (agrega_estacion == true)
                        CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", u.TipoEstacion);


                    // Distance is written only on Destino locations, and only for road or rail.
                    // Origen locations and sea or air shipments never carry DistanciaRecorrida.
                    if (u.TipoUbicacion == Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino)
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                        {
                            // Formatted like the other decimals through formato_numero with commas
                            // removed, so 150 with two decimals becomes "150.00".
                            CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", u.DistanciaRecorrida.ToString(formato_numero).Replace(",", ""));
                        }
                    }


                    bool permitir_domicilio = true;
                    // A location with TipoEstacion "02" on a rail shipment gets no Domicilio node.
                    // Every other case writes it when u.Domicilio is set.
                    if (u.TipoEstacion == "02" && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                    {
                        permitir_domicilio = false;
                    }

                    if (permitir_domicilio == true && u.Domicilio != null)
                    {
                        // The address element is a child of the current Ubicacion because it is
                        // opened before the Ubicacion end call below.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");

                        // Street through municipality are each written only when non-blank, so
                        // empty address parts produce no attribute.
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", u.Domicilio.Calle);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", u.Domicilio.NumeroExterior);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", u.Domicilio.NumeroInterior);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", u.Domicilio.Colonia);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", u.Domicilio.Localidad);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", u.Domicilio.Referencia);
                        }
                        if (!string.IsNullOrWhiteSpace(u.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", u.Domicilio.Municipio);
                        }
                        // State, country and postal code are written without a blank check
                        // whenever the Domicilio node is written.
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", u.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", u.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", u.Domicilio.CodigoPostal);

                        CfdiWriteEndElement(generar_cadena, writer);
                    }


                    // Closes this Ubicacion, so each loop pass opens and closes exactly one
                    // element at this level.
                    CfdiWriteEndElement(generar_cadena, writer);
                }

                CfdiWriteEndElement(generar_cadena, writer);
            }


            // Unlike Ubicaciones, the Mercancias element is opened unconditionally. It stays open
            // until after the transport-specific nodes, so Autotransporte, TransporteMaritimo,
            // TransporteAereo and TransporteFerroviario all nest inside it next to the Mercancia
            // children.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancias");

            // Gross total weight is always written, formatted with formato_numero and stripped of
            // commas.
            CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoBrutoTotal.ToString(formato_numero).Replace(",", ""));

            CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte20.Mercancias.UnidadPeso);

            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                // Net total weight is written only for sea or rail shipments.
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoNetoTotal.ToString(formato_numero).Replace(",", ""));
            }

            // The goods count uses the default ToString, so it gets no formato_numero decimals or
            // grouping.
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte20.Mercancias.NumTotalMercancias.ToString());

            // The appraisal charge is written only for air shipments and only when positive, so a
            // zero or negative value leaves the attribute out even for air.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null && comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion > 0)
            {
                CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion.ToString(formato_numero).Replace(",", ""));
            }


            // Goods items are written in array order. A null or empty array writes no Mercancia
            // elements but leaves the surrounding Mercancias element in place.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 0)
            {
                foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercancia m in comprobante.Complemento.CartaPorte20.Mercancias.Mercancia)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancia");
                    // The goods key is always written and comes first in each Mercancia.
                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", m.BienesTransp);


                    // The STCC key is limited to rail shipments and skipped when blank. The inner
                    // if governs only the next line, so Descripcion below is written for every
                    // goods item in every transport mode.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                    {
                        if(!string.IsNullOrWhiteSpace(m.ClaveSTCC))
                            CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", m.ClaveSTCC);
                    }
                        CfdiWriteAttribute(generar_cadena, writer, "Descripcion", m.Descripcion);


                    // Quantity is formatted with formato_numero, so with three decimals 12 becomes
                    // "12.000".
                    CfdiWriteAttribute(generar_cadena, writer, "Cantidad", m.Cantidad.ToString(formato_numero).Replace(",", ""));
                    CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", m.ClaveUnidad);

                    if (!string.IsNullOrWhiteSpace(m.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", m.Unidad);
                    }
                    // Dimensions need both a non-blank value and road or air transport. Sea and
                    // rail shipments drop them even when they are filled in.
                    if (!string.IsNullOrWhiteSpace(m.Dimensiones))
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", m.Dimensiones);
                        }
                    }


                    // The hazardous-material flag is written when it is marked as specified or
                    // when it equals Sí. A Sí value is therefore written even if the specified
                    // flag is false, while a No value is written only when marked specified.
                    if (m.MaterialPeligrosoSpecified || m.MaterialPeligroso == Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", m.MaterialPeligroso.ToString());
                    }

                    // For hazardous goods, the material key is always passed. Packaging is added
                    // only when that key has text, and the packaging description only when it also
                    // has text.
                    if (m.MaterialPeligroso == Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "CveMaterialPeligroso", m.CveMaterialPeligroso);

                        if (!string.IsNullOrWhiteSpace(m.CveMaterialPeligroso))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Embalaje", m.Embalaje);
                            if (!string.IsNullOrWhiteSpace(m.DescripEmbalaje))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "DescripEmbalaje", m.DescripEmbalaje);
                            }
                        }
                    }


                    // Weight in kilograms is written for every goods item.
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", m.PesoEnKg.ToString(formato_numero).Replace(",", ""));

                    // Value is always written for air shipments, even at zero, and otherwise only
                    // when positive.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null || m.ValorMercancia > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", m.ValorMercancia.ToString(formato_numero).Replace(",", ""));
                    }

                    // Currency follows the same rule as value: always for air, otherwise only when
                    // non-blank.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(m.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", m.Moneda);
                    }



                    // The tariff fraction is written for every goods item of an international
                    // shipment. The foreign-trade UUID is added only for Salida and only when
                    // non-blank, so Entrada shipments never carry it.
                    if (comprobante.Complemento.CartaPorte20.TranspInternac == Entities.Complementos.CartaPorte20.CartaPorteTranspInternac.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", m.FraccionArancelaria);

                        if (comprobante.Complemento.CartaPorte20.EntradaSalidaMerc == Entities.Complementos.CartaPorte20.CartaPorteEntradaSalidaMerc.Salida)
                        {
                            if (!string.IsNullOrWhiteSpace(m.UUIDComercioExt))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", m.UUIDComercioExt);
                            }
                        }
                    }



                    // All Pedimento elements of an item share one Pedimentos wrapper, which is
                    // skipped when the list is null or empty.
                    if (m.Pedimentos != null && m.Pedimentos.Length > 0)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimentos");

                        foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaPedimentos p in m.Pedimentos)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimento");

                            CfdiWriteAttribute(generar_cadena, writer, "Pedimento", p.Pedimento);

                            CfdiWriteEndElement(generar_cadena, writer);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }



                    if (m.GuiasIdentificacion != null && m.GuiasIdentificacion.Length > 0)
                    {
                        // Each guide is written in its own GuiasIdentificacion element.
                        foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion gi in m.GuiasIdentificacion)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:GuiasIdentificacion");

                            CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", gi.NumeroGuiaIdentificacion);
                            CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", gi.DescripGuiaIdentificacion);
                            // Guide weight uses the default ToString rather than formato_numero,
                            // so its decimals follow the value's own default text rather than
                            // CantidadDecimales.
                            CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", gi.PesoGuiaIdentificacion.ToString());

                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }


                    // Per-goods quantities are written only when the item has entries and more
                    // than one Ubicacion has TipoUbicacion Destino. Example: with two Destino
                    // locations and three entries, three CantidadTransporta elements are written,
                    // while with a single Destino the entries are dropped. Ubicaciones must be
                    // non-null here, because Array.FindAll throws ArgumentNullException on a null
                    // array.
                    if (m.CantidadTransporta != null && m.CantidadTransporta.Length > 0)
                    {
                        var ubicaciones_destino = Array.FindAll<CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacion>(comprobante.Complemento.CartaPorte20.Ubicaciones, (x)
                            =>
                        {
                            return (x.TipoUbicacion == CFDLib.Entities.Complementos.CartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino);
                        });
                        if (ubicaciones_destino.Length > 1)
                        {
                            foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasMercanciaCantidadTransporta cq in m.CantidadTransporta)
                            {
                                // Each entry becomes one CantidadTransporta element directly
                                // inside the current Mercancia.
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CantidadTransporta");

                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", cq.Cantidad.ToString(formato_numero).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", cq.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", cq.IDDestino);

                                // CvesTransporte is added only when there is more than one goods
                                // item and CantidadTransporte returns more than 1 for the same
                                // comprobante. The call is repeated for each entry.
                                if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 1 && CantidadTransporte(comprobante) > 1)
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", cq.CvesTransporte);
                                }

                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }


                    // Every goods item of a maritime shipment gets a DetalleMercancia element, so
                    // m.DetalleMercancia must be set on each of them or the property reads below
                    // throw NullReferenceException.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DetalleMercancia");

                            // Unit, gross, net and tare weight are always written inside the
                            // detail, and the three weights go through formato_numero.
                            CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", m.DetalleMercancia.UnidadPesoMerc);
                            CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", m.DetalleMercancia.PesoBruto.ToString(formato_numero).Replace(",", ""));
                            CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", m.DetalleMercancia.PesoNeto.ToString(formato_numero).Replace(",", ""));
                            CfdiWriteAttribute(generar_cadena, writer, "PesoTara", m.DetalleMercancia.PesoTara.ToString(formato_numero).Replace(",", ""));

                            // The piece count is written only when positive.
                            if (m.DetalleMercancia.NumPiezas > 0)
                            { CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", m.DetalleMercancia.NumPiezas.ToString()); }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }


                    // Closes this Mercancia after its nested Pedimentos, guides, quantities and
                    // detail, which keeps those children inside it.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }

            // The road section reads IdentificacionVehicular with no null check, so it must be set
            // whenever Autotransporte is set. Seguros and Remolques are optional.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Autotransporte");

                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.PermSCT);

                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.NumPermisoSCT);



                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:IdentificacionVehicular");

                CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);

                CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);

                // Model year is written with the default ToString, with no decimal formatting.
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());

                CfdiWriteEndElement(generar_cadena, writer);



                // When Seguros exists, the civil-liability insurer and policy are always written.
                // The environmental and cargo insurers and policies are each written only when
                // non-blank.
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

                    // The premium is written only when positive, so zero is treated as absent.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(formato_numero).Replace(",", ""));
                    }

                    CfdiWriteEndElement(generar_cadena, writer);
                }


                // All trailers share one Remolques wrapper. In the sea and rail sections below, by
                // contrast, each repeated item is written directly with no wrapper.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques != null && comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques.Length > 0)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolques");

                     foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasAutotransporteRemolque r in comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques)
                     {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolque");

                            CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", r.SubTipoRem);
                            CfdiWriteAttribute(generar_cadena, writer, "Placa", r.Placa);

                        CfdiWriteEndElement(generar_cadena, writer);
                     }

                    CfdiWriteEndElement(generar_cadena, writer);
                }



                // Closes Autotransporte, after IdentificacionVehicular, Seguros and Remolques have
                // each been closed.
                CfdiWriteEndElement(generar_cadena, writer);
            }



            // Maritime attributes mix three kinds of value: optional text, skipped when blank;
            // optional numbers, skipped when zero or negative; and required values, always passed
            // as stored.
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

                // A year of zero or less counts as absent and is omitted.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc);
                }

                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NacionalidadEmbarc);

                // Gross tonnage is always written, formatted with formato_numero even when zero.
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(formato_numero).Replace(",", ""));

                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoCarga);

                CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumCertITC);

                // Length, beam and draft are each written only when positive.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora.ToString(formato_numero).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga.ToString(formato_numero).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado.ToString(formato_numero).Replace(",", ""));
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

                // Containers are written straight under TransporteMaritimo with no wrapper, and
                // the seal number is optional for each container.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                {
                    foreach(CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteMaritimoContenedor c in comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");

                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", c.MatriculaContenedor);

                        CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", c.TipoContenedor);

                        if (!string.IsNullOrWhiteSpace(c.NumPrecinto))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", c.NumPrecinto);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                CfdiWriteEndElement(generar_cadena, writer);
            }



            // The air permit, permit number, waybill number and carrier code are always written.
            // Each braceless if below guards only the single call that follows it.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteAereo");

                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.PermSCT);


                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPermisoSCT);


                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave))
                CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave);


                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg))
                CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg);


                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro))
                CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro);


                CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumeroGuia);


                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato))
                CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato);


                CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.CodigoTransportista);


                // The shipper's RFC is written only when non-blank. The foreign registration and
                // residence use the same trimmed, upper-cased comparison as the location and
                // figure checks.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador);
                }

                if(!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador) && comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador.Trim().ToUpper() == "XEXX010101000")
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


            // Service type and traffic type are always written for rail, and the insurer and
            // policy only when non-blank.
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


                // Each rights-of-way entry is its own element directly inside
                // TransporteFerroviario, with kilometers paid formatted through formato_numero.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso ddp in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DerechosDePaso");

                            CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", ddp.TipoDerechoDePaso);
                            CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", ddp.KilometrajePagado.ToString(formato_numero).Replace(",", ""));

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                }



                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarro c in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Carro");

                            CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", c.TipoCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", c.MatriculaCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", c.GuiaCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", c.ToneladasNetasCarro.ToString(formato_numero).Replace(",", ""));


                            // A car's containers nest inside its Carro element because they are
                            // written before the Carro end call, and both container weights use
                            // formato_numero.
                            if (c.Contenedor != null && c.Contenedor.Length > 0)
                            {
                                foreach(CFDLib.Entities.Complementos.CartaPorte20.CartaPorteMercanciasTransporteFerroviarioCarroContenedor ctd in c.Contenedor)
                                {
                                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");

                                    CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", ctd.TipoContenedor);
                                    CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", ctd.PesoContenedorVacio.ToString(formato_numero).Replace(",", ""));
                                    CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", ctd.PesoNetoMercancia.ToString(formato_numero).Replace(",", ""));

                                    CfdiWriteEndElement(generar_cadena, writer);
                                }
                            }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }


                CfdiWriteEndElement(generar_cadena, writer);
            }


            // Closes Mercancias after every goods item and transport node, so FiguraTransporte
            // below is a sibling of Mercancias under the root.
            CfdiWriteEndElement(generar_cadena, writer);



            // The figure section is omitted entirely when the array is null or empty. Otherwise
            // every TiposFigura entry sits inside a single FiguraTransporte wrapper.
            if (comprobante.Complemento.CartaPorte20.FiguraTransporte != null && comprobante.Complemento.CartaPorte20.FiguraTransporte.Length > 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:FiguraTransporte");

                foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFigura tf in comprobante.Complemento.CartaPorte20.FiguraTransporte)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TiposFigura");

                    // Figure type is always written. RFC, license and name are each written only
                    // when non-blank.
                    CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", tf.TipoFigura);

                    if (!string.IsNullOrWhiteSpace(tf.RFCFigura))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", tf.RFCFigura);
                    }

                    if (!string.IsNullOrWhiteSpace(tf.NumLicencia))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", tf.NumLicencia);
                    }

                    if (!string.IsNullOrWhiteSpace(tf.NombreFigura))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", tf.NombreFigura);
                    }

                    // Uses the same trimmed, upper-cased comparison as for locations. When the RFC
                    // matches, the foreign registration and residence are passed without a blank
                    // check.
                    if (!string.IsNullOrWhiteSpace(tf.RFCFigura) && tf.RFCFigura.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", tf.NumRegIdTribFigura);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", tf.ResidenciaFiscalFigura);
                    }



                    // Each transport part gets its own PartesTransporte element inside the current
                    // TiposFigura, with no wrapper.
                    if (tf.PartesTransporte != null && tf.PartesTransporte.Length > 0)
                    {
                        foreach (CFDLib.Entities.Complementos.CartaPorte20.CartaPorteTiposFiguraPartesTransporte pt in tf.PartesTransporte)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:PartesTransporte");

                                CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", pt.ParteTransporte);

                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }


                    // The figure's address follows the same attribute rules as a location address,
                    // but no transport-type condition can suppress it.
                    if (tf.Domicilio != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", tf.Domicilio.Calle);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", tf.Domicilio.NumeroExterior);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", tf.Domicilio.NumeroInterior);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", tf.Domicilio.Colonia);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", tf.Domicilio.Localidad);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", tf.Domicilio.Referencia);
                        }

                        if (!string.IsNullOrWhiteSpace(tf.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", tf.Domicilio.Municipio);
                        }

                        CfdiWriteAttribute(generar_cadena, writer, "Estado", tf.Domicilio.Estado);

                        CfdiWriteAttribute(generar_cadena, writer, "Pais", tf.Domicilio.Pais);

                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", tf.Domicilio.CodigoPostal);



                        CfdiWriteEndElement(generar_cadena, writer);
                    }


                    CfdiWriteEndElement(generar_cadena, writer);
                }


                CfdiWriteEndElement(generar_cadena, writer);
            }



            // Closes the root element opened at the start. The early return happens before any
            // element is opened, so that path writes nothing at all.
            CfdiWriteEndElement(generar_cadena, writer);
        }
    }
}
