/*
 * Serializes the CartaPorte complement of a Comprobante into XML. It walks the object graph in a
 * fixed order: the CartaPorte root and its attributes, then Ubicaciones, then Mercancias (the
 * goods followed by each transport-mode block), then FiguraTransporte. Every element and attribute
 * goes through the class's CfdiWriteStartElement, CfdiWriteAttribute and CfdiWriteEndElement
 * helpers, each given the same generar_cadena flag and writer, so start and end calls must stay
 * balanced and nested exactly like the element tree. Whether an attribute appears depends mostly
 * on which transport blocks are non-null, on TranspInternac and fiscal residence, and on
 * blank-string checks. All decimal values share one comma-stripped format built from
 * CantidadDecimales.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.Complementos.CartaPorte;
using System;
using System.Xml;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Writes the cartaporte:CartaPorte element for comprobante, or writes nothing when the
        /// guard below returns. CantidadDecimales sets the decimal places of most numeric
        /// attributes, while generar_cadena and writer are only forwarded to the Cfdi* helpers. The
        /// caller must supply a complete Mercancias and every sub-object that the chosen transport
        /// mode dereferences without a null check. Examples are each Ubicacion's Domicilio, each
        /// maritime good's DetalleMercancia, the IdentificacionVehicular for road transport, and
        /// Emisor.
        /// </summary>
        public void CartaPorte(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Returns without writing anything when there is no voucher, no complement, or no
            // CartaPorte. Code below this point reads
            // CartaPorte and its Mercancias without further null checks.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte == null)
            {
                return;
            }
            // Builds a standard numeric format such as "N2" when CantidadDecimales is 2. The N
            // format inserts group separators, so every use is followed by Replace(",", ""). With
            // a culture that groups with commas and uses a period decimal point, 12345.678 becomes
            // "12,345.68" and then "12345.68". With CantidadDecimales of 0 the value is rounded to
            // a whole number.
            string formatocantidad = string.Format("N{0}", CantidadDecimales);

            // Opens the root element. It stays open until the final CfdiWriteEndElement at the end
            // of the method, and every element opened in between is closed before that call.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CartaPorte");
            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte.Version);
            // TranspInternac is an enum, so its member name (Sí or No) is written as the attribute
            // value.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte.TranspInternac.ToString());

            // EntradaSalidaMerc and ViaEntradaSalida are written only for international transport
            // and are left out entirely for national trips. EntradaSalidaMerc is also written as
            // its enum member name.
            if (comprobante.Complemento.CartaPorte.TranspInternac == CartaPorteTranspInternac.Sí)
            {
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte.ViaEntradaSalida);
            }

            // TotalDistRec is written only when road or rail transport is present, so a
            // maritime-only or air-only shipment omits it even if the value is set. The same
            // road-or-rail test decides DistanciaRecorrida for each destination further down.
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte.TotalDistRec.ToString(formatocantidad).Replace(",", ""));
            }

            // The Ubicaciones wrapper is emitted only for a non-null, non-empty array, so an empty
            // array produces no empty element.
            if (comprobante.Complemento.CartaPorte.Ubicaciones != null && comprobante.Complemento.CartaPorte.Ubicaciones.Length > 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicaciones");

                // Each location becomes one Ubicacion element. Its attributes (TipoEstacion,
                // DistanciaRecorrida) are written first, then the optional Origen and Destino
                // children, then Domicilio. The order of these calls is the order of the output.
                foreach (CartaPorteUbicacion ubicacion in comprobante.Complemento.CartaPorte.Ubicaciones)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicacion");

                    // Decides whether TipoEstacion is written. For national transport it depends
                    // only on whether a rail, maritime or air block exists. For international
                    // transport it depends only on this location's Domicilio.Pais being "MEX".
                    // Example: a national trip with only AutotransporteFederal leaves the flag
                    // false, so no location gets TipoEstacion.
                    bool aplica_atributo_tipo_estacion = false;

                    if (comprobante.Complemento.CartaPorte.TranspInternac == CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            aplica_atributo_tipo_estacion = true;
                        }
                    }
                    else if (ubicacion.Domicilio != null && ubicacion.Domicilio.Pais == "MEX")
                    {
                        aplica_atributo_tipo_estacion = true;
                    }

                    if (aplica_atributo_tipo_estacion)
                    {
                        // The value is written as stored. TipoEstacion is read again later to
                        // decide whether this location's Domicilio is emitted.
                        CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", ubicacion.TipoEstacion);
                    }

                    if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null ||
                        comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        // Only locations that carry a Destino get DistanciaRecorrida. With road or
                        // rail transport, an origin-only location has none while every destination
                        // location does.
                        if (ubicacion.Destino != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", ubicacion.DistanciaRecorrida.ToString(formatocantidad).Replace(",", ""));
                        }
                    }

                    if (ubicacion.Origen != null)
                    {
                        // Origen is optional for each location. When it is null no Origen element
                        // is written, and the location can still contain Destino and Domicilio.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Origen");
                        // IDOrigen is written only if at least one good in the whole shipment has
                        // CantidadTransporta entries, which carry IDOrigen and IDDestino of their
                        // own. The scan covers all goods again for every location, and
                        // Array.Exists needs Mercancias.Mercancia to be a non-null array here.
                        if (Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", ubicacion.Origen.IDOrigen);
                        }

                        // RFCRemitente is written when ResidenciaFiscal is blank or exactly "MEX".
                        // Any other residence omits it.
                        if (string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) ||
                            ubicacion.Origen.ResidenciaFiscal == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCRemitente", ubicacion.Origen.RFCRemitente);
                        }

                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NombreRemitente))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreRemitente", ubicacion.Origen.NombreRemitente);
                        }

                        // Chooses among three cases for NumRegIdTrib. A residence that is
                        // non-blank and not "MEX" writes it. Otherwise it is written whenever
                        // RFCRemitente differs from Emisor.Rfc, even if blank. Only when the two
                        // RFCs match does it depend on NumRegIdTrib being non-blank. Example:
                        // residence blank, RFCRemitente equal to Emisor.Rfc and NumRegIdTrib empty
                        // fails all three tests, so the attribute is skipped.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) && ubicacion.Origen.ResidenciaFiscal != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }
                        else if (ubicacion.Origen.RFCRemitente != comprobante.Emisor.Rfc)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }
                        else if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }

                        // ResidenciaFiscal is written only when NumRegIdTrib is non-blank,
                        // whichever of the branches above emitted that tax ID.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Origen.ResidenciaFiscal);
                        }

                        // NumEstacion is written, even if empty, whenever a rail, maritime or air
                        // block exists. It is omitted for road-only trips.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.Origen.NumEstacion);
                        }

                        // NombreEstacion depends on NumEstacion being non-blank, not on the
                        // transport mode.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumEstacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.Origen.NombreEstacion);
                        }

                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                        {
                            // NavegacionTrafico is an enum, so its member name becomes the
                            // attribute value. It appears only with maritime transport.
                            CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.Origen.NavegacionTrafico.ToString());
                        }

                        // FechaHoraSalida is always written, then Origen is closed. Origen holds
                        // attributes only and has no child elements.
                        CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalida", ubicacion.Origen.FechaHoraSalida);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    if (ubicacion.Destino != null)
                    {
                        // Destino mirrors Origen with the recipient fields, but its NumRegIdTrib
                        // rule has no RFC comparison.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Destino");

                        // Uses the same shipment-wide test as IDOrigen: IDDestino appears only
                        // when some good has CantidadTransporta entries.
                        if (Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IDDestino", ubicacion.Destino.IDDestino);
                        }

                        // RFCDestinatario is written for a blank or "MEX" residence and omitted
                        // for any other residence.
                        if (string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) ||
                            ubicacion.Destino.ResidenciaFiscal == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCDestinatario", ubicacion.Destino.RFCDestinatario);
                        }

                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NombreDestinatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreDestinatario", ubicacion.Destino.NombreDestinatario);
                        }
                        // There is no comparison with Emisor.Rfc here, unlike the Origen case. A
                        // destination's NumRegIdTrib is written exactly when its residence is
                        // non-blank and not "MEX".
                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) && ubicacion.Destino.ResidenciaFiscal != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Destino.NumRegIdTrib);
                        }

                        // As with Origen, ResidenciaFiscal is written only when NumRegIdTrib is
                        // non-blank.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Destino.ResidenciaFiscal);
                        }

                        // The station attributes use the same tests as Origen. NumEstacion is
                        // written for rail, maritime or air; NombreEstacion whenever NumEstacion
                        // is non-blank; NavegacionTrafico only for maritime.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                            comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.Destino.NumEstacion);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NumEstacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.Destino.NombreEstacion);
                        }
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.Destino.NavegacionTrafico.ToString());
                        }

                        // FechaHoraProgLlegada is always written, then Destino is closed.
                        CfdiWriteAttribute(generar_cadena, writer, "FechaHoraProgLlegada", ubicacion.Destino.FechaHoraProgLlegada);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Domicilio is emitted for every location except on a rail shipment where the
                    // location's TipoEstacion is "02". In every other case ubicacion.Domicilio is
                    // dereferenced without a null check, so it must be present.
                    bool agrega_domicilio = true;

                    if (ubicacion.TipoEstacion == "02" && comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        agrega_domicilio = false;
                    }

                    if (agrega_domicilio)
                    {
                        //Domicilio
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");
                        // Calle, Estado, Pais and CodigoPostal are always written. NumeroExterior,
                        // NumeroInterior, Colonia, Localidad, Referencia and Municipio are written
                        // only when non-blank. The same layout and order repeat for the Operador,
                        // Propietario, Arrendatario and Notificado addresses.
                        CfdiWriteAttribute(generar_cadena, writer, "Calle", ubicacion.Domicilio.Calle);
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", ubicacion.Domicilio.NumeroExterior);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", ubicacion.Domicilio.NumeroInterior);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", ubicacion.Domicilio.Colonia);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", ubicacion.Domicilio.Localidad);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", ubicacion.Domicilio.Referencia);
                        }
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", ubicacion.Domicilio.Municipio);
                        }
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", ubicacion.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", ubicacion.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", ubicacion.Domicilio.CodigoPostal);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Closes this Ubicacion. Origen, Destino and Domicilio must all be closed
                    // before this call.
                    CfdiWriteEndElement(generar_cadena, writer);
                }

                // Closes the Ubicaciones wrapper, which was opened only inside this if block, so
                // the pair stays balanced.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            //MERCANCIAS
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancias");

            // Mercancias is written unconditionally, unlike Ubicaciones. PesoBrutoTotal and
            // UnidadPeso appear only with rail or air transport, so road-only and maritime-only
            // shipments omit both.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoBrutoTotal.ToString(formatocantidad).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte.Mercancias.UnidadPeso);
            }

            // PesoNetoTotal is tied to maritime or rail, a different pair of modes from the gross
            // weight. A rail shipment gets all three weight attributes; an air shipment gets only
            // the gross ones.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoNetoTotal.ToString(formatocantidad).Replace(",", ""));
            }

            // NumTotalMercancias is written as the stored number. It is not computed here from the
            // length of the Mercancia array.
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte.Mercancias.NumTotalMercancias.ToString());

            // CargoPorTasacion is written only for air transport and only when positive. A zero or
            // negative charge is omitted rather than written as 0.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                if(comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion.ToString(formatocantidad).Replace(",", ""));
                }
            }
            
            // Each Mercancia becomes one element. All of its attributes are written before its
            // optional CantidadTransporta and DetalleMercancia children.
            if (comprobante.Complemento.CartaPorte.Mercancias.Mercancia != null &&
                comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 0)
            {
                foreach (CartaPorteMercanciasMercancia mercancia in comprobante.Complemento.CartaPorte.Mercancias.Mercancia)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancia");
                    // BienesTransp is always written, even when blank. Its blank state also
                    // matters for the TipoDeComprobante check below.
                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);

                    // ClaveSTCC is written only when a rail block exists and the value is
                    // non-blank.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null &&
                        !string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                    }

                    // Descripcion, Cantidad and ClaveUnidad are written for every good except one
                    // case. When TipoDeComprobante is "T" and this good's BienesTransp is blank,
                    // all three are skipped together.
                    bool aplica_descripcion_cantidad_unidad_medida = true;

                    if (comprobante.TipoDeComprobante == "T" && string.IsNullOrWhiteSpace(mercancia.BienesTransp))
                    {
                        aplica_descripcion_cantidad_unidad_medida = false;
                    }

                    if (aplica_descripcion_cantidad_unidad_medida)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                        // Cantidad uses the shared format. Example: 2.5 with CantidadDecimales of
                        // 3 gives "2.500".
                        CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(formatocantidad).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);
                    }

                    if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                    }
                    // Dimensiones is considered only for air transport, and even then only when
                    // non-blank.
                    if(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                    {
                        if(!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                        }
                    }

                    // MaterialPeligroso is written when its Specified flag is set or when its
                    // value is Sí. With the flag false and the value No, the attribute is omitted.
                    // With Specified true and value No, "No" is written.
                    if (mercancia.MaterialPeligrosoSpecified ||
                        mercancia.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                    }

                    // The hazardous-material details apply only when the value is Sí.
                    // CveMaterialPeligroso is then always written, but Embalaje and
                    // DescripEmbalaje are skipped if that key is blank, and DescripEmbalaje also
                    // needs its own value to be non-blank.
                    if (mercancia.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "CveMaterialPeligroso", mercancia.CveMaterialPeligroso);

                        if (!string.IsNullOrWhiteSpace(mercancia.CveMaterialPeligroso))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Embalaje", mercancia.Embalaje);
                            if (!string.IsNullOrWhiteSpace(mercancia.DescripEmbalaje))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "DescripEmbalaje", mercancia.DescripEmbalaje);
                            }
                        }
                    }
                    // PesoEnKg is written for every good, with the same decimal format as the
                    // other quantities.
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(formatocantidad).Replace(",", ""));

                    // Air transport forces ValorMercancia and Moneda to be written even when zero
                    // or blank. Other modes write them only when the value is positive or the
                    // currency is non-blank. Example: a road shipment with ValorMercancia 0 and an
                    // empty Moneda omits both.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null ||
                        mercancia.ValorMercancia > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(formatocantidad).Replace(",", ""));
                    }

                    if(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null ||
                        !string.IsNullOrWhiteSpace(mercancia.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                    }

                    // FraccionArancelaria is written for every good on an international trip, even
                    // if blank. UUIDComercioExt is added only when EntradaSalidaMerc is Salida and
                    // this good carries a non-blank value.
                    if (comprobante.Complemento.CartaPorte.TranspInternac == CartaPorteTranspInternac.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);

                        if (comprobante.Complemento.CartaPorte.EntradaSalidaMerc == CartaPorteEntradaSalidaMerc.Salida &&
                            !string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                        }
                    }

                    // CantidadTransporta children are written only when this good has entries and
                    // more than one location has a Destino. With a single destination, the entries
                    // are not written even if present. Array.FindAll needs Ubicaciones to be
                    // non-null at this point.
                    if (mercancia.CantidadTransporta != null &&
                        mercancia.CantidadTransporta.Length > 0)
                    {
                        if (Array.FindAll(comprobante.Complemento.CartaPorte.Ubicaciones, x => x.Destino != null).Length > 1)
                        {
                            foreach (CartaPorteMercanciasMercanciaCantidadTransporta cantidad_transporta in mercancia.CantidadTransporta)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CantidadTransporta");
                                // Each entry writes Cantidad in the shared decimal format,
                                // followed by its IDOrigen and IDDestino strings as stored.
                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", cantidad_transporta.Cantidad.ToString(formatocantidad).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", cantidad_transporta.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", cantidad_transporta.IDDestino);

                                // CvesTransporte is written only when there are at least two goods
                                // and CantidadTransporte(comprobante) returns more than 1. That
                                // call is repeated for every entry of every good.
                                if (comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 1 && CantidadTransporte(comprobante) > 1)
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", cantidad_transporta.CvesTransporte);
                                }
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                    // Every good gets a DetalleMercancia child when maritime transport is present,
                    // so mercancia.DetalleMercancia must be non-null then. UnidadPeso and the
                    // three weights are always written.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DetalleMercancia");

                        CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", mercancia.DetalleMercancia.UnidadPeso);
                        CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(formatocantidad).Replace(",", ""));

                        CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(formatocantidad).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(formatocantidad).Replace(",", ""));

                        // NumPiezas is omitted when zero or less. It also goes through the decimal
                        // format, so 12 pieces with CantidadDecimales of 2 become "12.00".
                        if (mercancia.DetalleMercancia.NumPiezas > 0)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString(formatocantidad).Replace(",", ""));
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Closes this Mercancia after its children.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }

            // The transport-mode blocks follow the goods in a fixed order: road, maritime, air,
            // rail. Each test is independent, so every non-null block is written.
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:AutotransporteFederal");
                // For road transport the permit and insurance attributes are always written, blank
                // or not. The maritime block skips these same fields when blank, and the air block
                // skips its insurance fields.
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NumPermisoSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NombreAseg);
                CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NumPolizaSeguro);

                // IdentificacionVehicular is always emitted inside AutotransporteFederal, so that
                // object must be non-null. AnioModeloVM is converted with plain ToString, not the
                // decimal format.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:IdentificacionVehicular");
                CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.ConfigVehicular);
                CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.PlacaVM);
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.AnioModeloVM.ToString());
                CfdiWriteEndElement(generar_cadena, writer);

                // Remolques is optional. The wrapper appears only if the trailer array is
                // non-empty, and each trailer writes SubTipoRem and Placa.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques.Length > 0)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Remolques");
                    foreach (CartaPorteMercanciasAutotransporteFederalRemolque remolque in comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Remolque");
                        CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", remolque.SubTipoRem);
                        CfdiWriteAttribute(generar_cadena, writer, "Placa", remolque.Placa);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }

                // Closes AutotransporteFederal after its IdentificacionVehicular and Remolques
                // children.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
            {
                // The maritime attributes follow three rules. Optional strings are skipped when
                // blank, some strings are always written, and the numbers AnioEmbarcacion, Eslora,
                // Manga and Calado are skipped unless positive.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:TransporteMaritimo");

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.PermSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.PermSCT);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumPermisoSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumPermisoSCT);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumPolizaSeguro);
                }

                // TipoEmbarcacion, Matricula and NumeroOMI are always written, even if empty.
                CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Matricula);
                CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumeroOMI);
                // AnioEmbarcacion is skipped when 0. When written it uses plain ToString rather
                // than the decimal format.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc);
                }

                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                // UnidadesDeArqBruto is always written in the decimal format, so 0 becomes "0.00"
                // with two decimals.
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(formatocantidad).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.TipoCarga);
                CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumCertITC);

                // Vessel dimensions are omitted when not positive, so a vessel whose Eslora is 0
                // simply has no Eslora attribute.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora.ToString(formatocantidad).Replace(",", ""));
                }
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga.ToString(formatocantidad).Replace(",", ""));
                }
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado.ToString(formatocantidad).Replace(",", ""));
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.LineaNaviera))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.LineaNaviera);
                }
                // NombreAgenteNaviero and NumAutorizacionNaviero are always written. NumViaje and
                // NumConocEmbarc follow only when non-blank.
                CfdiWriteAttribute(generar_cadena, writer, "NombreAgenteNaviero", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreAgenteNaviero);
                CfdiWriteAttribute(generar_cadena, writer, "NumAutorizacionNaviero", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumAutorizacionNaviero);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumViaje))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumViaje", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumViaje);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumConocEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumConocEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumConocEmbarc);
                }

                // Each maritime container writes MatriculaContenedor and TipoContenedor, plus
                // NumPrecinto if non-blank. This is a different type from the rail-car containers
                // written further down.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                {
                    foreach (CartaPorteMercanciasTransporteMaritimoContenedor contenedor in comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Contenedor");
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", contenedor.MatriculaContenedor);

                        CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", contenedor.TipoContenedor);

                        if (!string.IsNullOrWhiteSpace(contenedor.NumPrecinto))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", contenedor.NumPrecinto);
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Closes TransporteMaritimo after its containers.
                CfdiWriteEndElement(generar_cadena, writer);
            }
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:TransporteAereo");
                // For air transport, PermSCT, NumPermisoSCT, MatriculaAeronave, NumeroGuia and
                // CodigoTransportista are always written. The insurance fields and LugarContrato
                // are written only when non-blank.
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumPermisoSCT);
                CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.MatriculaAeronave);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumPolizaSeguro);
                }

                CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumeroGuia);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.LugarContrato))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.LugarContrato);
                }
                // RFCTransportista and the pair NumRegIdTribTranspor/ResidenciaFiscalTranspor
                // exclude each other. A non-blank RFC writes only the RFC; a blank one writes only
                // the pair, even if its values are empty. CodigoTransportista sits between them in
                // the output.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista);
                }
                CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.CodigoTransportista);
                if (string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribTranspor", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumRegIdTribTranspor);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalTranspor", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalTranspor);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreTransportista);
                }
                // The shipper follows the same either-or rule: RFCEmbarcador when non-blank,
                // otherwise NumRegIdTribEmbarc and ResidenciaFiscalEmbarc.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador);
                }
                if (string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreEmbarcador);
                }


                // Closes TransporteAereo, which has no child elements.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:TransporteFerroviario");

                // TipoDeServicio is always written. NombreAseg and NumPolizaSeguro are written
                // only when non-blank.
                CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.TipoDeServicio);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                }

                // Concesionario is written only when it differs from Emisor.Rfc, so it is omitted
                // when the two values are equal.
                if (comprobante.Emisor.Rfc != comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Concesionario", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario);
                }

                // Each DerechosDePaso entry writes TipoDerechoDePaso and KilometrajePagado, the
                // latter in the shared decimal format.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    foreach (CartaPorteMercanciasTransporteFerroviarioDerechosDePaso derechos_paso in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DerechosDePaso");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", derechos_paso.TipoDerechoDePaso);
                        CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", derechos_paso.KilometrajePagado.ToString(formatocantidad).Replace(",", ""));
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Each rail car writes four attributes, then its optional Contenedor children with
                // PesoContenedorVacio and PesoNetoMercancia, and only then closes the car.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (CartaPorteMercanciasTransporteFerroviarioCarro carro in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Carro");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", carro.TipoCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", carro.MatriculaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", carro.GuiaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", carro.ToneladasNetasCarro.ToString(formatocantidad).Replace(",", ""));

                        if (carro.Contenedor != null && carro.Contenedor.Length > 0)
                        {
                            foreach (CartaPorteMercanciasTransporteFerroviarioCarroContenedor contenedor in carro.Contenedor)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Contenedor");
                                CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", contenedor.TipoContenedor);
                                CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", contenedor.PesoContenedorVacio.ToString(formatocantidad).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", contenedor.PesoNetoMercancia.ToString(formatocantidad).Replace(",", ""));
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Closes TransporteFerroviario after its DerechosDePaso and Carro children.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // Closes Mercancias. FiguraTransporte is a sibling of Mercancias under CartaPorte, so
            // it has to be written after this call.
            CfdiWriteEndElement(generar_cadena, writer);

            // FiguraTransporte is optional. When it is null, the method goes straight to closing
            // CartaPorte.
            if (comprobante.Complemento.CartaPorte.FiguraTransporte != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:FiguraTransporte");
                CfdiWriteAttribute(generar_cadena, writer, "CveTransporte", comprobante.Complemento.CartaPorte.FiguraTransporte.CveTransporte);

                // Operators are written only when AutotransporteFederal exists. Operadores is an
                // array of arrays: each non-empty inner array becomes one Operadores element
                // holding its Operador entries. Empty inner arrays produce nothing.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores.Length > 0)
                {
                    foreach (CartaPorteFiguraTransporteOperadoresOperador[] operadores in comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores)
                    {
                        if (operadores.Length > 0)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operadores");
                            foreach (CartaPorteFiguraTransporteOperadoresOperador operador in operadores)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operador");
                                // RFCOperador is written whenever ResidenciaFiscalOperador is
                                // anything other than exactly "MEX", including null or blank. For
                                // a "MEX" residence it is omitted.
                                if (operador.ResidenciaFiscalOperador != "MEX")
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "RFCOperador", operador.RFCOperador);
                                }
                                CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", operador.NumLicencia);

                                if (!string.IsNullOrWhiteSpace(operador.NombreOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "NombreOperador", operador.NombreOperador);
                                }
                                // NumRegIdTribOperador is written only when RFCOperador is blank,
                                // even if the tax ID itself is blank. ResidenciaFiscalOperador
                                // also needs that tax ID to be non-blank. Example: RFC blank with
                                // a non-blank tax ID writes both; a non-blank RFC writes neither.
                                if (string.IsNullOrWhiteSpace(operador.RFCOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribOperador", operador.NumRegIdTribOperador);
                                }
                                if (string.IsNullOrWhiteSpace(operador.RFCOperador) && !string.IsNullOrWhiteSpace(operador.NumRegIdTribOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalOperador", operador.ResidenciaFiscalOperador);
                                }
                                // The operator's address is optional, unlike a Ubicacion address,
                                // and uses the same field layout.
                                if (operador.Domicilio != null)
                                {
                                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");
                                    CfdiWriteAttribute(generar_cadena, writer, "Calle", operador.Domicilio.Calle);
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.NumeroExterior))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", operador.Domicilio.NumeroExterior);
                                    }
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.NumeroInterior))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", operador.Domicilio.NumeroInterior);
                                    }
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.Colonia))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "Colonia", operador.Domicilio.Colonia);
                                    }
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.Localidad))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "Localidad", operador.Domicilio.Localidad);
                                    }
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.Referencia))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "Referencia", operador.Domicilio.Referencia);
                                    }
                                    if (!string.IsNullOrWhiteSpace(operador.Domicilio.Municipio))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "Municipio", operador.Domicilio.Municipio);
                                    }
                                    CfdiWriteAttribute(generar_cadena, writer, "Estado", operador.Domicilio.Estado);
                                    CfdiWriteAttribute(generar_cadena, writer, "Pais", operador.Domicilio.Pais);
                                    CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", operador.Domicilio.CodigoPostal);
                                    CfdiWriteEndElement(generar_cadena, writer);
                                }
                                // Closes this Operador. After the inner loop, the next end call
                                // closes the Operadores group for this inner array.
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                }

                // Each owner uses the operator rules: RFCPropietario unless the residence is
                // exactly "MEX", NumRegIdTribPropietario only when the RFC is blank, and the
                // residence only when that tax ID is also non-blank.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario.Length > 0)
                {
                    foreach (CartaPorteFiguraTransportePropietario propietario in comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Propietario");
                        
                        if (propietario.ResidenciaFiscalPropietario != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCPropietario", propietario.RFCPropietario);
                        }
                        if (!string.IsNullOrWhiteSpace(propietario.NombrePropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombrePropietario", propietario.NombrePropietario);
                        }

                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribPropietario", propietario.NumRegIdTribPropietario);
                        }
                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario) && !string.IsNullOrWhiteSpace(propietario.NumRegIdTribPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalPropietario", propietario.ResidenciaFiscalPropietario);
                        }
                        // The owner's address is optional and uses the shared address layout.
                        if (propietario.Domicilio != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", propietario.Domicilio.Calle);
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.NumeroExterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", propietario.Domicilio.NumeroExterior);
                            }
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.NumeroInterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", propietario.Domicilio.NumeroInterior);
                            }
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.Colonia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Colonia", propietario.Domicilio.Colonia);
                            }
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.Localidad))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Localidad", propietario.Domicilio.Localidad);
                            }
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.Referencia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Referencia", propietario.Domicilio.Referencia);
                            }
                            if (!string.IsNullOrWhiteSpace(propietario.Domicilio.Municipio))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Municipio", propietario.Domicilio.Municipio);
                            }
                            CfdiWriteAttribute(generar_cadena, writer, "Estado", propietario.Domicilio.Estado);
                            CfdiWriteAttribute(generar_cadena, writer, "Pais", propietario.Domicilio.Pais);
                            CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", propietario.Domicilio.CodigoPostal);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Lessees follow the owner logic exactly, using the Arrendatario fields.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario.Length > 0)
                {
                    foreach (CartaPorteFiguraTransporteArrendatario arrendatario in comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Arrendatario");
                        
                        if (arrendatario.ResidenciaFiscalArrendatario != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCArrendatario", arrendatario.RFCArrendatario);
                        }
                        if (!string.IsNullOrWhiteSpace(arrendatario.NombreArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreArrendatario", arrendatario.NombreArrendatario);
                        }

                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribArrendatario", arrendatario.NumRegIdTribArrendatario);
                        }
                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario) && !string.IsNullOrWhiteSpace(arrendatario.NumRegIdTribArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalArrendatario", arrendatario.ResidenciaFiscalArrendatario);
                        }
                        if (arrendatario.Domicilio != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", arrendatario.Domicilio.Calle);
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.NumeroExterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", arrendatario.Domicilio.NumeroExterior);
                            }
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.NumeroInterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", arrendatario.Domicilio.NumeroInterior);
                            }
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.Colonia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Colonia", arrendatario.Domicilio.Colonia);
                            }
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.Localidad))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Localidad", arrendatario.Domicilio.Localidad);
                            }
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.Referencia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Referencia", arrendatario.Domicilio.Referencia);
                            }
                            if (!string.IsNullOrWhiteSpace(arrendatario.Domicilio.Municipio))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Municipio", arrendatario.Domicilio.Municipio);
                            }
                            CfdiWriteAttribute(generar_cadena, writer, "Estado", arrendatario.Domicilio.Estado);
                            CfdiWriteAttribute(generar_cadena, writer, "Pais", arrendatario.Domicilio.Pais);
                            CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", arrendatario.Domicilio.CodigoPostal);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Notified parties differ from the other figures in one rule: RFCNotificado is
                // written only for maritime transport with a residence of "MEX". The tax-ID,
                // residence and address rules match the owner and lessee blocks.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado.Length > 0)
                {
                    foreach (CartaPorteFiguraTransporteNotificado notificado in comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Notificado");

                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null &&
                            notificado.ResidenciaFiscalNotificado == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCNotificado", notificado.RFCNotificado);
                        }
                        if (!string.IsNullOrWhiteSpace(notificado.NombreNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreNotificado", notificado.NombreNotificado);
                        }

                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribNotificado", notificado.NumRegIdTribNotificado);
                        }
                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado) && !string.IsNullOrWhiteSpace(notificado.NumRegIdTribNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalNotificado", notificado.ResidenciaFiscalNotificado);
                        }
                        if (notificado.Domicilio != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", notificado.Domicilio.Calle);
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.NumeroExterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", notificado.Domicilio.NumeroExterior);
                            }
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.NumeroInterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", notificado.Domicilio.NumeroInterior);
                            }
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.Colonia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Colonia", notificado.Domicilio.Colonia);
                            }
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.Localidad))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Localidad", notificado.Domicilio.Localidad);
                            }
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.Referencia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Referencia", notificado.Domicilio.Referencia);
                            }
                            if (!string.IsNullOrWhiteSpace(notificado.Domicilio.Municipio))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Municipio", notificado.Domicilio.Municipio);
                            }
                            CfdiWriteAttribute(generar_cadena, writer, "Estado", notificado.Domicilio.Estado);
                            CfdiWriteAttribute(generar_cadena, writer, "Pais", notificado.Domicilio.Pais);
                            CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", notificado.Domicilio.CodigoPostal);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Closes FiguraTransporte after all of its operator, owner, lessee and
                // notified-party children.
                CfdiWriteEndElement(generar_cadena, writer);

            }

            // Closes CartaPorte, the element opened before any attribute was written. The early
            // return happens before that start call, so no start and end pair is left unbalanced.
            CfdiWriteEndElement(generar_cadena, writer);
        }
    }
}
