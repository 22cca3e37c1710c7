/*
 * Writes a receipt's waybill complement as nested XML through the CfdiWriteStartElement,
 * CfdiWriteAttribute and CfdiWriteEndElement calls, passing each call the same generar_cadena flag
 * and writer. The method walks the complement from the top down. It opens the root, writes the
 * locations, then the goods with their transport-mode sections, then the transport figures, and
 * closes the root last. Which attributes and children appear depends mostly on three things: which
 * transport sections (road, maritime, air, rail) are non-null, whether transport is international,
 * and residence values compared with "MEX". Each start call is paired with an end call inside the
 * same branch, so the output nesting follows the nesting of the if blocks.
 */
using System.Xml;
using CFDLib.Entities.Cfd33;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// generar_cadena and writer are handed unchanged to every CfdiWrite call, so this method
        /// only decides what is written and in what order. CantidadDecimales fixes the decimal
        /// places of every numeric attribute.
        /// </summary>
        public void CartaPorte(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, short CantidadDecimales, Entities.ConfiguracionEntity configuracion)
        {
            // Nothing is written without a receipt or a complement. A missing CartaPorte also
            // returns early on both paths, so an invoice without a waybill adds nothing. Past
            // this guard, every access to CartaPorte and CartaPorte.Mercancias assumes both are
            // non-null.
            if (comprobante == null ||
                comprobante.Complemento == null ||
                comprobante.Complemento.CartaPorte == null) return;

            // Builds the "N" numeric pattern with CantidadDecimales places, which is used with
            // Replace(",", "") for every decimal attribute below. Example: CantidadDecimales 2
            // gives "N2". In a culture that groups thousands with commas, 1234.5 formats as
            // "1,234.50", and the Replace turns that into "1234.50". The decimal count always
            // comes from the parameter, whatever the variable name says.
            string formatTwoDecimals = string.Format("N{0}", CantidadDecimales);

            #region CartaPorte

            // Opens the root element. It stays open through every section below and is closed only
            // by the method's last end call, so any new section must be written before that call.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CartaPorte");

            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte.Version);
            // TranspInternac is written as the enum member name that ToString returns, so the
            // attribute text is the member itself, for example Sí.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte.TranspInternac.ToString());
            // Only international transport carries the entry/exit direction and the route. A
            // domestic waybill leaves out both attributes, whatever EntradaSalidaMerc and
            // ViaEntradaSalida hold.
            if (comprobante.Complemento.CartaPorte.TranspInternac == Entities.Complementos.CartaPorte.CartaPorteTranspInternac.Sí)
            {
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte.ViaEntradaSalida);
            }

            // The total distance is written only when a road or rail section is present, so
            // maritime-only or air-only waybills omit it. With 2 decimals, 1500 is written as
            // "1500.00".
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte.TotalDistRec.ToString(formatTwoDecimals).Replace(",", ""));
            }

        #region Ubicaciones

        // A null or empty location list skips the whole Ubicaciones element, wrapper included, so
        // no empty wrapper is written.
        if (comprobante.Complemento.CartaPorte.Ubicaciones != null &&
                comprobante.Complemento.CartaPorte.Ubicaciones.Length > 0)
        {
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicaciones");

            foreach (var ubicacion in comprobante.Complemento.CartaPorte.Ubicaciones)
		    {
                // Each location becomes one Ubicacion element. It holds its attributes, then an
                // optional Origen, an optional Destino and normally a Domicilio, in that order.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicacion");

                // Decides whether TipoEstacion is written. For domestic transport it is written
                // only when a rail, maritime or air section exists, so a road-only domestic trip
                // omits it. For international transport the location itself decides: it is written
                // when the location's Domicilio has Pais "MEX", and omitted when Domicilio is null
                // or names another country.
                bool agregar_estacion = false;
                if (comprobante.Complemento.CartaPorte.TranspInternac == Entities.Complementos.CartaPorte.CartaPorteTranspInternac.No)
                {
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                        comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                        comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                    {
                        agregar_estacion = true;
                    }
                }
                else
                {
                    if (ubicacion.Domicilio != null &&
                        ubicacion.Domicilio.Pais == "MEX")
                    {
                        agregar_estacion = true;
                    }
                }

                if (agregar_estacion)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", ubicacion.TipoEstacion);
                }

                // The per-location distance is written only for road or rail transport, and only
                // on locations that have a Destino. An origin-only location never carries it, even
                // when DistanciaRecorrida is set.
                if ((comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null || 
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null) && 
                    ubicacion.Destino != null)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", ubicacion.DistanciaRecorrida.ToString(formatTwoDecimals).Replace(",", ""));
                }

                //Origen
                if (ubicacion.Origen != null)
                {
                    // Writes the Origen attributes: identifier, sender identity, station data and
                    // departure time, each with its own condition.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Origen");

                    // IDOrigen is written only if at least one item of goods lists
                    // CantidadTransporta entries, because those entries carry IDOrigen and
                    // IDDestino values. Array.Exists throws on a null array, so Mercancia must be
                    // non-null here even though a later loop checks it.
                    var cantidad_transporta = System.Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0);
                    if (cantidad_transporta)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", ubicacion.Origen.IDOrigen);
                    }
                    // The sender's RFC is written when its fiscal residence is blank or "MEX". A
                    // foreign residence leaves RFCRemitente out.
                    if (string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) || ubicacion.Origen.ResidenciaFiscal == "MEX")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "RFCRemitente", ubicacion.Origen.RFCRemitente);
                    }

                    if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NombreRemitente))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreRemitente", ubicacion.Origen.NombreRemitente);
                    }

                    // Chooses whether NumRegIdTrib is written. A foreign residence always writes
                    // it. With a blank or "MEX" residence, it is written whenever RFCRemitente
                    // differs from the issuer's RFC, even if NumRegIdTrib is blank. When the two
                    // RFCs match, it is written only if it has text. Example: residence "MEX",
                    // sender RFC equal to Emisor.Rfc and an empty NumRegIdTrib writes nothing.
                    // Emisor must be non-null on this branch.
                    if (!string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) && ubicacion.Origen.ResidenciaFiscal != "MEX")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                    }
                    else
                    {
                        if (ubicacion.Origen.RFCRemitente != comprobante.Emisor.Rfc)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }
                        else if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }
                    }

                    // ResidenciaFiscal depends on NumRegIdTrib: it is written only when
                    // NumRegIdTrib holds text, so a residence with no tax number is dropped.
                    if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Origen.ResidenciaFiscal);
                    }

                    // The station number is written on every rail, maritime or air waybill, even
                    // when blank. NombreEstacion below needs a non-blank NumEstacion, so a
                    // road-only waybill writes neither.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                        comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                        comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.Origen.NumEstacion);
                    }

                    if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumEstacion))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.Origen.NombreEstacion);
                    }

                    // NavegacionTrafico is written only when the maritime section exists, using
                    // ToString to give the stored value's text form.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.Origen.NavegacionTrafico.ToString());
                    }

                    // Every Origen carries its departure time, written as stored with no
                    // formatting here.
                    CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalida", ubicacion.Origen.FechaHoraSalida);

                    // Closes Origen before Destino opens, so the two are siblings inside the same
                    // Ubicacion.
                    CfdiWriteEndElement(generar_cadena, writer);
                }

                //Destino
                if (ubicacion.Destino != null)
                {
                    // Destino mirrors Origen, using the recipient's fields and the planned arrival
                    // time.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Destino");

                    // Uses the same test as IDOrigen: IDDestino appears only when some item of
                    // goods has CantidadTransporta entries.
                    var cantidad_transporta = System.Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0);
                    if (cantidad_transporta)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "IDDestino", ubicacion.Destino.IDDestino);
                    }
                    if (string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) || ubicacion.Destino.ResidenciaFiscal == "MEX")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "RFCDestinatario", ubicacion.Destino.RFCDestinatario);
                    }

                    if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NombreDestinatario))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreDestinatario", ubicacion.Destino.NombreDestinatario);
                    }

                    // Unlike Origen, there is no comparison with the issuer's RFC. NumRegIdTrib is
                    // written only for a non-blank residence other than "MEX".
                    if (!string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) && ubicacion.Destino.ResidenciaFiscal != "MEX")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Destino.NumRegIdTrib);
                    }

                    // ResidenciaFiscal again depends on a non-blank NumRegIdTrib, not on the
                    // residence value itself.
                    if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NumRegIdTrib))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Destino.ResidenciaFiscal);
                    }

                    // Station fields follow the same rules as in Origen: NumEstacion for rail,
                    // maritime or air, and NombreEstacion only with a non-blank NumEstacion.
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

                    // Every Destino carries FechaHoraProgLlegada, written as stored.
                    CfdiWriteAttribute(generar_cadena, writer, "FechaHoraProgLlegada", ubicacion.Destino.FechaHoraProgLlegada);

                    CfdiWriteEndElement(generar_cadena, writer);
                }

                // The address is written for every location except when TipoEstacion is "02" and a
                // rail section exists; then no Domicilio element appears. In every other case
                // ubicacion.Domicilio is dereferenced and must be non-null.
                bool agregar_domicilio = true;
                if (ubicacion.TipoEstacion == "02")
                {
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        agregar_domicilio = false;
                    }
                }

                //Domicilio
                if (agregar_domicilio)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");

                    // Calle, Estado, Pais and CodigoPostal are always written. The exterior and
                    // interior numbers, colonia, locality, reference and municipality are written
                    // only when they hold non-whitespace text.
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

                // Closes the Ubicacion for this location. The end call after the loop closes the
                // Ubicaciones wrapper.
                CfdiWriteEndElement(generar_cadena, writer);
		    }

            CfdiWriteEndElement(generar_cadena, writer);
        }

        #endregion

        #region Mercancias

            // Unlike Ubicaciones, Mercancias is always written. It stays open through all the
            // transport-mode sections below, which become its children.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancias");

            // Gross total weight and its unit are written only for rail or air, while
            // PesoNetoTotal below is written for maritime or rail. So a rail waybill carries both
            // weights and a road-only one carries neither.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoBrutoTotal.ToString(formatTwoDecimals).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte.Mercancias.UnidadPeso);
            }

            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null ||
                comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoNetoTotal.ToString(formatTwoDecimals).Replace(",", ""));
            }

            // NumTotalMercancias is written on every waybill with plain ToString, not the decimal
            // pattern.
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte.Mercancias.NumTotalMercancias.ToString());

            // The appraisal charge needs both an air section and a positive amount; zero or
            // negative amounts are left out.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null && comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion > 0)
            {
                CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion.ToString(formatTwoDecimals).Replace(",", ""));
            }

            // A null or empty goods list writes no Mercancia elements, but the Mercancias element
            // and its totals are still written.
            if (comprobante.Complemento.CartaPorte.Mercancias.Mercancia != null &&
                comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 0)
            {
                foreach (var mercancia in comprobante.Complemento.CartaPorte.Mercancias.Mercancia)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancia");

                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);

                    // ClaveSTCC is written only for rail, and only when it has text.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        if (!string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                            CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                    }

                    // When TipoDeComprobante is "T" and BienesTransp is blank, Descripcion,
                    // Cantidad and ClaveUnidad are skipped for that item; every other combination
                    // writes all three. Example: type "T" with BienesTransp filled still writes
                    // them. BienesTransp itself was written above in every case, even when blank.
                    bool agregar_datos = true;
                    if (comprobante.TipoDeComprobante == "T" && string.IsNullOrWhiteSpace(mercancia.BienesTransp))
                        agregar_datos = false;

                    if (agregar_datos)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                        CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(formatTwoDecimals).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);
                    }

                    // Unidad is optional and is written only when it has text.
                    if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                    }

                    // Dimensiones is written only for air transport, and only when it has text.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                    {
                        if (!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                    }

                    // MaterialPeligroso is written when its specified flag is set, or when its
                    // value is Sí even if the flag is clear. With the flag clear and any other
                    // value, the attribute is omitted.
                    if (mercancia.MaterialPeligrosoSpecified ||
                        mercancia.MaterialPeligroso == Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                    }

                    // For Sí, the hazardous-material key is written even when blank. Embalaje
                    // needs a non-blank key, and DescripEmbalaje also needs its own text. So Sí
                    // with an empty key writes only CveMaterialPeligroso.
                    if (mercancia.MaterialPeligroso == Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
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

                    // The weight in kilograms is written for each item with the shared pattern;
                    // for example 25 with 3 decimals becomes "25.000".
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(formatTwoDecimals).Replace(",", ""));

                    // Air transport always writes ValorMercancia and, below, Moneda, even when
                    // zero or blank. Other modes write the value only when it is positive and the
                    // currency only when it has text.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null || mercancia.ValorMercancia > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(formatTwoDecimals).Replace(",", ""));
                    }

                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(mercancia.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                    }

                    // International items always carry FraccionArancelaria. UUIDComercioExt is
                    // added only for Salida and only when it has text, so Entrada never writes it.
                    if (comprobante.Complemento.CartaPorte.TranspInternac == Entities.Complementos.CartaPorte.CartaPorteTranspInternac.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);
                        if (comprobante.Complemento.CartaPorte.EntradaSalidaMerc == Entities.Complementos.CartaPorte.CartaPorteEntradaSalidaMerc.Salida)
                        {
                            if (!string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                            }
                        }
                    }

                    // CantidadTransporta children are written only when the item has entries and
                    // more than one location has a Destino. Example: destinations at two stops
                    // give a count of 2, and every entry is written. A single destination gives 1,
                    // and the entries are dropped. Ubicaciones must be non-null here, because
                    // Array.FindAll throws on a null array.
                    if (mercancia.CantidadTransporta != null &&
                        mercancia.CantidadTransporta.Length > 0)
                    {
                        var ubicacicon_destino = System.Array.FindAll(comprobante.Complemento.CartaPorte.Ubicaciones, x => x.Destino != null);
                        if (ubicacicon_destino.Length > 1)
                        {
                            foreach (var cantidad in mercancia.CantidadTransporta)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CantidadTransporta");
                                // Each entry writes its quantity with the shared pattern, then
                                // both identifiers. On the locations, IDOrigen and IDDestino
                                // appear only when some item has such entries, as tested above.
                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", cantidad.Cantidad.ToString(formatTwoDecimals).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", cantidad.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", cantidad.IDDestino);

                                // CvesTransporte is added only when there is more than one item of
                                // goods and CantidadTransporte(comprobante) returns more than 1.
                                // Either condition alone leaves it out.
                                if (comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 1 &&
                                    CantidadTransporte(comprobante) > 1)
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", cantidad.CvesTransporte);
                                }

                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }

                    // On maritime waybills each item gets a DetalleMercancia child, so
                    // mercancia.DetalleMercancia must then be non-null because its fields are read
                    // directly.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DetalleMercancia");

                        // The weight unit and all three weights are always written. With 2
                        // decimals, gross 100, net 90 and tare 10 become "100.00", "90.00" and
                        // "10.00". No check that gross equals net plus tare is made here.
                        CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", mercancia.DetalleMercancia.UnidadPeso);
                        CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(formatTwoDecimals).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(formatTwoDecimals).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(formatTwoDecimals).Replace(",", ""));

                        // NumPiezas is left out when it is 0 or less. When written, it is a whole
                        // number, with no decimal pattern.
                        if (mercancia.DetalleMercancia.NumPiezas > 0)
                            CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString());

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Closes the Mercancia element after its optional CantidadTransporta and
                    // DetalleMercancia children.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }

            #region AutotransporteFederal

            // The road section writes the permit and insurance fields as stored, with no
            // conditions, then one IdentificacionVehicular child. IdentificacionVehicular must be
            // non-null whenever AutotransporteFederal is.
            if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:AutotransporteFederal");

                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NumPermisoSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NombreAseg);
                CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.NumPolizaSeguro);

                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:IdentificacionVehicular");

                CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.ConfigVehicular);
                CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.PlacaVM);
                // The model year is written with ToString, so it has no decimal pattern or
                // grouping.
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.AnioModeloVM.ToString());

                CfdiWriteEndElement(generar_cadena, writer);

                // Trailers are wrapped in a single Remolques element only when at least one
                // exists. A null or empty array also leaves out the wrapper.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques.Length > 0)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Remolques");

                    foreach (var remolque in comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Remolque");

                        CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", remolque.SubTipoRem);
                        CfdiWriteAttribute(generar_cadena, writer, "Placa", remolque.Placa);

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    CfdiWriteEndElement(generar_cadena, writer);
                }

                // Closes AutotransporteFederal after IdentificacionVehicular and the optional
                // Remolques, keeping both inside it.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            #endregion

            #region Transporte Maritimo

            // In the maritime section, the permit, insurer, policy, vessel name, shipping line,
            // voyage and bill-of-lading fields are optional and need text. Vessel type,
            // registration, OMI number, nationality, tonnage, cargo type, certificate and agent
            // fields are always written.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
            {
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

                CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Matricula);

                CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumeroOMI);
                // The year and the three dimension values count as absent when zero or less, so a
                // default zero is never written.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc);
                }

                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                // Gross tonnage is always written with the shared pattern, so zero appears as
                // "0.00" with two decimals.
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(formatTwoDecimals).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.TipoCarga);
                CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumCertITC);


                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora.ToString(formatTwoDecimals).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga.ToString(formatTwoDecimals).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado.ToString(formatTwoDecimals).Replace(",", ""));
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.LineaNaviera))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.LineaNaviera);
                }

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

                // Containers here are direct children of TransporteMaritimo, one element each,
                // with no wrapper. NumPrecinto is their only optional attribute.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Contenedor");
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", item.MatriculaContenedor);
                        CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", item.TipoContenedor);
                        if (!string.IsNullOrWhiteSpace(item.NumPrecinto))
                            CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", item.NumPrecinto);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Closes TransporteMaritimo after its Contenedor children.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            #endregion

            #region Transporte aereo

            // In the air section, the permit, permit number, registration, guide number and
            // CodigoTransportista are always written. Insurer, policy, place of contract and the
            // names need text.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:TransporteAereo");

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

                // The carrier is identified either by RFCTransportista or, when that is blank, by
                // NumRegIdTribTranspor plus ResidenciaFiscalTranspor. The two checks are exact
                // opposites, so one form is always chosen and never both. CodigoTransportista is
                // written between them, which fixes the attribute order.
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

                // The shipper follows the same either-or rule. A non-blank RFCEmbarcador excludes
                // the foreign tax number and residence. A blank one writes both, even if they are
                // blank themselves.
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

                CfdiWriteEndElement(generar_cadena, writer);
            }

            #endregion

            #region TransporteFerroviario

            // In the rail section TipoDeServicio is always written, while insurer and policy need
            // text.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:TransporteFerroviario");

                CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.TipoDeServicio);
                
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                }

                // Concesionario is left out when it equals the issuer's RFC and written otherwise,
                // including when it is null or blank. Emisor must be non-null here.
                if (comprobante.Emisor.Rfc != comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Concesionario", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario);
                }

                // Each right of way is its own DerechosDePaso element, with no wrapper.
                // KilometrajePagado uses the shared pattern, so 12.5 becomes "12.50" with two
                // decimals.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    foreach (var derecho_paso in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DerechosDePaso");

                        CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", derecho_paso.TipoDerechoDePaso);
                        CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", derecho_paso.KilometrajePagado.ToString(formatTwoDecimals).Replace(",", ""));

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Each Carro writes its type, registration, guide and net tons, then its
                // containers as nested Contenedor elements with the empty weight and net goods
                // weight. A car with no containers writes none.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro != null &&
                    comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (var carro in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Carro");

                        CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", carro.TipoCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", carro.MatriculaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", carro.GuiaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", carro.ToneladasNetasCarro.ToString(formatTwoDecimals).Replace(",", ""));

                        if (carro.Contenedor != null &&
                            carro.Contenedor.Length > 0)
                        {
                            foreach (var item in carro.Contenedor)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Contenedor");

                                CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", item.TipoContenedor);
                                CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", item.PesoContenedorVacio.ToString(formatTwoDecimals).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", item.PesoNetoMercancia.ToString(formatTwoDecimals).Replace(",", ""));

                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        // Closes the Carro. The end call after the loop closes
                        // TransporteFerroviario.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }

            #endregion

            // Closes Mercancias, so FiguraTransporte below is a sibling of Mercancias inside the
            // root, not a child.
            CfdiWriteEndElement(generar_cadena, writer);

        #endregion

        #region FiguraTransporte

            // A null FiguraTransporte skips the element entirely. When present, CveTransporte is
            // always written.
            if (comprobante.Complemento.CartaPorte.FiguraTransporte != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:FiguraTransporte");

                CfdiWriteAttribute(generar_cadena, writer, "CveTransporte", comprobante.Complemento.CartaPorte.FiguraTransporte.CveTransporte);

                #region Operador

                // Operators are written only when a road section exists. Operadores is an array of
                // arrays: each non-empty inner array becomes one Operadores element with one
                // Operador per entry, and an empty inner array writes nothing. A null inner array
                // would throw on Length.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores.Length > 0)
                {
                    foreach (var operadores in comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores)
                    {
                        if (operadores.Length > 0)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operadores");

                            foreach (var operador in operadores)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operador");

                                // RFCOperador is written whenever ResidenciaFiscalOperador is not
                                // exactly "MEX", which includes null or blank residences. A
                                // residence of "MEX" omits it.
                                if (operador.ResidenciaFiscalOperador != "MEX")
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "RFCOperador", operador.RFCOperador);
                                }

                                CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", operador.NumLicencia);

                                if (!string.IsNullOrWhiteSpace(operador.NombreOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "NombreOperador", operador.NombreOperador);
                                }

                                // When RFCOperador is blank, NumRegIdTribOperador is written, even
                                // if it is blank itself. The residence is added only when that tax
                                // number has text. Example: a blank RFC and a blank tax number
                                // write NumRegIdTribOperador alone, without
                                // ResidenciaFiscalOperador.
                                if (string.IsNullOrWhiteSpace(operador.RFCOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribOperador", operador.NumRegIdTribOperador);
                                }

                                if (string.IsNullOrWhiteSpace(operador.RFCOperador) && !string.IsNullOrWhiteSpace(operador.NumRegIdTribOperador))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalOperador", operador.ResidenciaFiscalOperador);
                                }

                                // The operator address is optional. When present, it follows the
                                // same required and optional fields as the location address.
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

                                CfdiWriteEndElement(generar_cadena, writer);
                            }

                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                }

                #endregion

                #region Propietario

                // Each owner becomes one Propietario element with no wrapper. Owners use the same
                // RFC, tax-number and residence rules as operators, but are not limited to road
                // transport.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario.Length > 0)
                {
                    foreach (var propietario in comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Propietario");
                        // As with operators, RFCPropietario is written unless the residence is
                        // exactly "MEX".
                        if (propietario.ResidenciaFiscalPropietario != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCPropietario", propietario.RFCPropietario);
                        }
                        if (!string.IsNullOrWhiteSpace(propietario.NombrePropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombrePropietario", propietario.NombrePropietario);
                        }
                        // A blank RFC brings in NumRegIdTribPropietario, and the residence is
                        // added only when that number has text.
                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribPropietario", propietario.NumRegIdTribPropietario);
                        }
                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario) && !string.IsNullOrWhiteSpace(propietario.NumRegIdTribPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalPropietario", propietario.ResidenciaFiscalPropietario);
                        }

                        // The owner address is optional and uses the same field rules as the other
                        // addresses.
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

                #endregion

                #region Arrendatario

                // Each lessee becomes one Arrendatario element, written under the same rules as
                // owners.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario.Length > 0)
                {
                    foreach (var arrendatario in comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Arrendatario");
                        // RFCArrendatario is written unless the residence is exactly "MEX".
                        if (arrendatario.ResidenciaFiscalArrendatario != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCArrendatario", arrendatario.RFCArrendatario);
                        }
                        if (!string.IsNullOrWhiteSpace(arrendatario.NombreArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreArrendatario", arrendatario.NombreArrendatario);
                        }
                        // The tax number and residence follow the same either-or pattern as for
                        // owners, keyed on a blank RFCArrendatario.
                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribArrendatario", arrendatario.NumRegIdTribArrendatario);
                        }
                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario) && !string.IsNullOrWhiteSpace(arrendatario.NumRegIdTribArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalArrendatario", arrendatario.ResidenciaFiscalArrendatario);
                        }

                        // The lessee address is optional, with Calle, Estado, Pais and
                        // CodigoPostal always written when it is present.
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

                #endregion

                #region Notificado

                // Each notified party becomes one Notificado element. Its RFC rule differs from
                // the other figures: RFCNotificado is written only on maritime waybills, and only
                // when the residence is exactly "MEX".
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado != null &&
                    comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado.Length > 0)
                {
                    foreach (var notificado in comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Notificado");
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null && notificado.ResidenciaFiscalNotificado == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCNotificado", notificado.RFCNotificado);
                        }
                        if (!string.IsNullOrWhiteSpace(notificado.NombreNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreNotificado", notificado.NombreNotificado);
                        }
                        // The tax number and residence follow the same rule as the other figures,
                        // keyed on a blank RFCNotificado, whether or not the RFC was written
                        // above.
                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribNotificado", notificado.NumRegIdTribNotificado);
                        }
                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado) && !string.IsNullOrWhiteSpace(notificado.NumRegIdTribNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalNotificado", notificado.ResidenciaFiscalNotificado);
                        }

                        // The notified party's address is optional and uses the same field rules
                        // as the other addresses.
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

                #endregion

                // Closes FiguraTransporte. This call is reached only when that element was opened
                // above.
                CfdiWriteEndElement(generar_cadena, writer);
            }

        #endregion

            // Closes the CartaPorte element opened at the start. Every path past the guard reaches
            // this call, since no branch returns early.
            CfdiWriteEndElement(generar_cadena, writer);

            #endregion
        }
    }
}
