/*
 * Serializes the CartaPorte31 complement of a Comprobante as a nested series of start-element,
 * attribute and end-element calls. The generar_cadena flag and writer are passed unchanged to
 * every helper, so one walk over the data drives whichever output the flag selects, in the same
 * order. The walk writes the root attributes, then Ubicaciones, then Mercancias (each goods item
 * with its children, followed by the Autotransporte, TransporteMaritimo, TransporteAereo and
 * TransporteFerroviario blocks), then FiguraTransporte, and finally closes the root. Which
 * attributes appear depends mainly on which transport-mode objects are non-null, on
 * TranspInternac, and on blank checks of string fields. Every start call is matched by an end call
 * in the same branch, and each element's attributes are written before its first child, so any
 * edit must keep both rules.
 */
using System;
using System.Xml;
using CFDLib.Entities;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Reads configuracion.CantidadDecimalesEnCFD before anything is written, so configuracion
        /// must be non-null once the early return is passed. CartaPorte31.Mercancias is
        /// dereferenced without a check from the root attributes onward, so it must be non-null
        /// too. The method returns nothing; its whole effect goes through the CfdiWrite* helpers in
        /// call order.
        /// </summary>
        public void CartaPorte31(bool generar_cadena, XmlTextWriter writer, Entities.Cfd40.Comprobante comprobante, Entities.ConfiguracionEntity configuracion)
        {
            // A missing CartaPorte31 returns quietly here on both the string and the XML paths.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte31 == null) return;

            // One format string is shared by every decimal attribute below, each followed by
            // Replace(",", "") to drop group separators. With CantidadDecimalesEnCFD = 2 the
            // format is "N2". Under a culture that uses "," for grouping and "." for decimals,
            // 12345.6 formats as "12,345.60" and ends up as "12345.60". With 0 the format is "N0",
            // so 12345.6 becomes "12,346" and then "12346", because N rounds to the given number
            // of places.
            string formatNumerosBC = string.Format("N{0}", configuracion.CantidadDecimalesEnCFD);

            // Opens the root element. It is closed by the final CfdiWriteEndElement at the end of
            // the method, and every element written in between nests inside it.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:CartaPorte");
            // Version and IdCCP are written as stored, with no blank check, so an empty value
            // still produces the attribute.
            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte31.Version);
            CfdiWriteAttribute(generar_cadena, writer, "IdCCP", comprobante.Complemento.CartaPorte31.IdCCP);
            // Writes the enum member name, which is "Sí" or "No" for the two members this method
            // compares against. The same value then gates the three international attributes below
            // and the per-goods FraccionArancelaria block.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte31.TranspInternac.ToString());

            // Only the Sí case adds EntradaSalidaMerc, ViaEntradaSalida and PaisOrigenDestino. For
            // No, all three are left out even if the model has values for them.
            if (comprobante.Complemento.CartaPorte31.TranspInternac == Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí)
            {
                // EntradaSalidaMerc is an enum and is written by member name. The same enum is
                // compared against Salida later to decide whether a goods item carries
                // UUIDComercioExt.
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte31.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte31.ViaEntradaSalida);
                CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte31.PaisOrigenDestino);
            }

            // TotalDistRec is tied to road or rail transport. A document whose only mode is
            // maritime or air gets no TotalDistRec attribute, whatever value the model holds.
            if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
            {
                // Formatted through formatNumerosBC. For example, 1250.5 with two decimals gives
                // "1,250.50" and is written as "1250.50".
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte31.TotalDistRec.ToString(formatNumerosBC).Replace(",", ""));
            }

            // RegistroISTMO is a bool. When it is true, the literal "Sí" is written, followed by
            // the two polo attributes as stored. When it is false, all three attributes are
            // omitted; no "No" value is emitted.
            if (comprobante.Complemento.CartaPorte31.RegistroISTMO)
            {
                CfdiWriteAttribute(generar_cadena, writer, "RegistroISTMO", "Sí");
                CfdiWriteAttribute(generar_cadena, writer, "UbicacionPoloOrigen", comprobante.Complemento.CartaPorte31.UbicacionPoloOrigen);
                CfdiWriteAttribute(generar_cadena, writer, "UbicacionPoloDestino", comprobante.Complemento.CartaPorte31.UbicacionPoloDestino);
            }

            //<cartaporte31:Ubicaciones>
            if (comprobante.Complemento.CartaPorte31.Ubicaciones != null && comprobante.Complemento.CartaPorte31.Ubicaciones.Length > 0)
            {
                // The Ubicaciones wrapper is opened only when the array has at least one entry. A
                // null or empty array skips the whole block, wrapper included, so no empty
                // Ubicaciones element can be produced.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Ubicaciones");

                // Each location produces one Ubicacion element: its attributes first, then at most
                // one Domicilio child, and then the Ubicacion is closed before the next iteration.
                foreach (Entities.Complementos.CartaPorte31.CartaPorteUbicacion ubicacion in comprobante.Complemento.CartaPorte31.Ubicaciones)
                {
                    //<cartaporte31:Ubicacion>
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Ubicacion");
                    // TipoUbicacion is an enum written by member name. Destino is the member
                    // checked below for DistanciaRecorrida and later for CantidadTransporta.
                    CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", ubicacion.TipoUbicacion.ToString());
                    // The predicate looks only at the goods array, not at the current location, so
                    // every location in the loop gets the same answer. Array.Exists throws
                    // ArgumentNullException on a null array, so Mercancias.Mercancia must be set
                    // whenever there is at least one location. Example: two goods items where one
                    // has a single CantidadTransporta entry makes the test true, and IDUbicacion
                    // is written on every location.
                    if (Array.Exists(comprobante.Complemento.CartaPorte31.Mercancias.Mercancia, (Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia x) => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", ubicacion.IDUbicacion);
                    }
                    // RFCRemitenteDestinatario is written unconditionally, while the name that
                    // follows is written only when it is not blank.
                    CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", ubicacion.RFCRemitenteDestinatario);
                    if (!string.IsNullOrWhiteSpace(ubicacion.NombreRemitenteDestinatario))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", ubicacion.NombreRemitenteDestinatario);
                    }
                    // The comparison trims and upper-cases the RFC first, so " xexx010101000 "
                    // also matches. On a match, NumRegIdTrib and ResidenciaFiscal are both written
                    // as stored, even if blank. The same test is repeated below for the air
                    // shipper and for each FiguraTransporte entry.
                    if (!string.IsNullOrWhiteSpace(ubicacion.RFCRemitenteDestinatario) && ubicacion.RFCRemitenteDestinatario.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.NumRegIdTrib);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.ResidenciaFiscal);
                    }

                    // NumEstacion is written for rail, maritime or air transport without checking
                    // its value, so a blank station number still yields the attribute. Road-only
                    // documents never carry it.
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null ||  comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.NumEstacion);
                    }
                    // NombreEstacion depends only on whether NumEstacion has a value, not on the
                    // transport mode. So the result follows the data: a non-blank NumEstacion
                    // brings the name along.
                    if (!string.IsNullOrWhiteSpace(ubicacion.NumEstacion))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.NombreEstacion);
                    }
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null)
                    {
                        // NavegacionTrafico is an enum written by member name, and only when a
                        // TransporteMaritimo block exists.
                        CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.NavegacionTrafico.ToString());
                    }
                    // FechaHoraSalidaLlegada is a string written as stored. No date formatting or
                    // validation happens here.
                    CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", ubicacion.FechaHoraSalidaLlegada);
                    // tipoEstacion collects the condition for writing TipoEstacion, because that
                    // condition comes from two different sources, described below.
                    bool tipoEstacion = false;
                    // Domestic case (No): TipoEstacion is needed whenever a rail, maritime or air
                    // block exists, regardless of the address. International case (Sí): it is
                    // needed only when the location has a Domicilio whose Pais equals "MEX"
                    // exactly. Example: Sí with Pais "USA" gives false; Sí with Pais "MEX" gives
                    // true; No with only Autotransporte gives false.
                    if (comprobante.Complemento.CartaPorte31.TranspInternac == Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null)
                        {
                            tipoEstacion = true;
                        }
                    }
                    else if (ubicacion.Domicilio != null && ubicacion.Domicilio.Pais == "MEX")
                    {
                        tipoEstacion = true;
                    }
                    if (tipoEstacion)
                    {
                        // TipoEstacion is written as stored, without a blank check, once the flag
                        // above is set.
                        CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", ubicacion.TipoEstacion);
                    }
                    // DistanciaRecorrida is written only on Destino locations, and only for road
                    // or rail transport. An Origen location never carries it, even when the model
                    // has a distance.
                    if (ubicacion.TipoUbicacion == Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Destino)
                    {
                        if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
                        {
                            // Uses the shared decimal format. For example, 35 with three decimals
                            // gives "35.000".
                            CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", ubicacion.DistanciaRecorrida.ToString(formatNumerosBC).Replace(",", ""));
                        }
                    }
                    // By default every location gets a Domicilio child. The test below is the only
                    // case that suppresses it.
                    bool elementDomicilio = true;
                    // The exact string "02" is compared, so "2" or " 02" does not match. Both the
                    // TipoEstacion value and a present TransporteFerroviario block are required to
                    // skip the address.
                    if (ubicacion.TipoEstacion == "02" && comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
                    {
                        elementDomicilio = false;
                    }

                    //<cartaporte31:Domicilio>
                    if (elementDomicilio)
                    {
                        // ubicacion.Domicilio is dereferenced with no null check, so every
                        // location that reaches this point must have a Domicilio. The only way
                        // around this is the TipoEstacion "02" rail case above.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Domicilio");
                        // The seven street-level fields, Calle through Municipio, are optional and
                        // each is written only when not blank. Their order here fixes the
                        // attribute order in the output.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", ubicacion.Domicilio.Calle);
                        }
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
                        // Estado, Pais and CodigoPostal are always written inside the Domicilio,
                        // even when blank.
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", ubicacion.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", ubicacion.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", ubicacion.Domicilio.CodigoPostal);
                        // Closes Domicilio. The following end call closes the enclosing Ubicacion,
                        // so these two must stay in this order inside the elementDomicilio branch
                        // structure.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    //</cartaporte31:Domicilio>
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                //</cartaporte31:Ubicacion>

                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:Ubicaciones>

            //<cartaporte31:Mercancias>
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Mercancias");
            // PesoBrutoTotal is written from the stored total. It is not recomputed from the goods
            // items' PesoEnKg, so the caller must keep it consistent.
            CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte31.Mercancias.PesoBrutoTotal.ToString(formatNumerosBC).Replace(",", ""));
            CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte31.Mercancias.UnidadPeso);

            // PesoNetoTotal is written only for maritime or rail transport. Road-only and air-only
            // documents omit it.
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte31.Mercancias.PesoNetoTotal.ToString(formatNumerosBC).Replace(",", ""));
            }

            // NumTotalMercancias uses its plain ToString with no decimal format. It is not
            // compared to Mercancia.Length, so the stored count is emitted even if it differs from
            // the number of items.
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte31.Mercancias.NumTotalMercancias.ToString());

            // CargoPorTasacion needs both an air block and a value above zero. A zero or negative
            // charge is left out even for air transport.
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null && comprobante.Complemento.CartaPorte31.Mercancias.CargoPorTasacion > 0)
            {
                CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte31.Mercancias.CargoPorTasacion.ToString(formatNumerosBC).Replace(",", ""));
            }

            // A true flag writes the literal "Sí". A false flag writes nothing.
            if (comprobante.Complemento.CartaPorte31.Mercancias.LogisticaInversaRecoleccionDevolucion)
            {
                CfdiWriteAttribute(generar_cadena, writer, "LogisticaInversaRecoleccionDevolucion", "Sí");
            }

            //<cartaporte31:Mercancia>
            if (comprobante.Complemento.CartaPorte31.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte31.Mercancias.Mercancia.Length > 0)
            {
                // Each goods item produces one Mercancia element. Its attributes come first, then
                // the DocumentacionAduanera, GuiasIdentificacion, CantidadTransporta and
                // DetalleMercancia children in that fixed order, and then the element is closed.
                foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercancia mercancia in comprobante.Complemento.CartaPorte31.Mercancias.Mercancia)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Mercancia");
                    // BienesTransp, Descripcion, Cantidad and ClaveUnidad are written
                    // unconditionally. Unidad, Dimensiones and the hazard fields that follow are
                    // conditional.
                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);
                    // ClaveSTCC needs a rail block and a non-blank value. Outside rail transport
                    // it is dropped even when set.
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null && !string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                    }
                    CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                    // Cantidad uses the shared decimal format. For example, 1500 with three
                    // decimals gives "1,500.000" and is written as "1500.000".
                    CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(formatNumerosBC).Replace(",", ""));
                    CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);
                    if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                    }

                    // Dimensiones must be non-blank, and either road or air transport must be
                    // present. For rail-only or maritime-only shipments it is omitted.
                    if (!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                    {
                        if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                        }
                    }
                    // MaterialPeligroso is written when the Specified flag is set or the value is
                    // Sí. Specified = false with value No omits it; Specified = true with value No
                    // writes "No"; value Sí always writes "Sí".
                    if (mercancia.MaterialPeligrosoSpecified || mercancia.MaterialPeligroso == Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                    }
                    if (mercancia.MaterialPeligroso == Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        // CveMaterialPeligroso is written for every hazardous item, even if blank.
                        // Embalaje, and then DescripEmbalaje, follow only when the key has a
                        // value. So a blank key also suppresses the packaging attributes.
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

                    //SectorCOFEPRIS
                    if (mercancia.SectorCOFEPRIS != null || !string.IsNullOrWhiteSpace(mercancia.SectorCOFEPRIS))
                    {
                        // With "x != null || !IsNullOrWhiteSpace(x)", the null test alone decides
                        // the result. Any non-null string opens this group, an empty string
                        // included, while null skips it, because IsNullOrWhiteSpace(null) is true
                        // and its negation is false. The optional fields inside follow the same
                        // rule, each tested independently and only reached when SectorCOFEPRIS is
                        // non-null.
                        CfdiWriteAttribute(generar_cadena, writer, "SectorCOFEPRIS", mercancia.SectorCOFEPRIS);
                        if (mercancia.NombreIngredienteActivo != null || !string.IsNullOrWhiteSpace(mercancia.NombreIngredienteActivo))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreIngredienteActivo", mercancia.NombreIngredienteActivo);
                        }
                        if (mercancia.NomQuimico != null || !string.IsNullOrWhiteSpace(mercancia.NomQuimico))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NomQuimico", mercancia.NomQuimico);
                        }
                        if (mercancia.DenominacionGenericaProd != null || !string.IsNullOrWhiteSpace(mercancia.DenominacionGenericaProd))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DenominacionGenericaProd", mercancia.DenominacionGenericaProd);
                        }
                        if (mercancia.DenominacionGenericaProd != null || !string.IsNullOrWhiteSpace(mercancia.DenominacionGenericaProd))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DenominacionDistintivaProd", mercancia.DenominacionDistintivaProd);
                        }
                        if (mercancia.Fabricante != null || !string.IsNullOrWhiteSpace(mercancia.Fabricante))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Fabricante", mercancia.Fabricante);
                        }
                        if (mercancia.FechaCaducidad != null || !string.IsNullOrWhiteSpace(mercancia.FechaCaducidad))
                        {
                            // FechaCaducidad is a string here and is passed through as stored,
                            // with no date conversion.
                            CfdiWriteAttribute(generar_cadena, writer, "FechaCaducidad", mercancia.FechaCaducidad);
                        }
                        if (mercancia.LoteMedicamento != null || !string.IsNullOrWhiteSpace(mercancia.LoteMedicamento))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "LoteMedicamento", mercancia.LoteMedicamento);
                        }
                        if (mercancia.FormaFarmaceutica != null || !string.IsNullOrWhiteSpace(mercancia.FormaFarmaceutica))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "FormaFarmaceutica", mercancia.FormaFarmaceutica);
                        }
                        if (mercancia.CondicionesEspTransp != null || !string.IsNullOrWhiteSpace(mercancia.CondicionesEspTransp))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "CondicionesEspTransp", mercancia.CondicionesEspTransp);
                        }
                        if (mercancia.RegistroSanitarioFolioAutorizacion != null || !string.IsNullOrWhiteSpace(mercancia.RegistroSanitarioFolioAutorizacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RegistroSanitarioFolioAutorizacion", mercancia.RegistroSanitarioFolioAutorizacion);
                        }
                        if (mercancia.PermisoImportacion != null || !string.IsNullOrWhiteSpace(mercancia.PermisoImportacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "PermisoImportacion", mercancia.PermisoImportacion);
                        }
                        if (mercancia.FolioImpoVUCEM != null || !string.IsNullOrWhiteSpace(mercancia.FolioImpoVUCEM))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "FolioImpoVUCEM", mercancia.FolioImpoVUCEM);
                        }
                        if (mercancia.NumCAS != null || !string.IsNullOrWhiteSpace(mercancia.NumCAS))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumCAS", mercancia.NumCAS);
                        }
                        if (mercancia.RazonSocialEmpImp != null || !string.IsNullOrWhiteSpace(mercancia.RazonSocialEmpImp))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RazonSocialEmpImp", mercancia.RazonSocialEmpImp);
                        }
                        if (mercancia.NumRegSanPlagCOFEPRIS != null || !string.IsNullOrWhiteSpace(mercancia.NumRegSanPlagCOFEPRIS))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegSanPlagCOFEPRIS", mercancia.NumRegSanPlagCOFEPRIS);
                        }
                        if (mercancia.DatosFabricante != null || !string.IsNullOrWhiteSpace(mercancia.DatosFabricante))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DatosFabricante", mercancia.DatosFabricante);
                        }
                        if (mercancia.DatosFormulador != null || !string.IsNullOrWhiteSpace(mercancia.DatosFormulador))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DatosFormulador", mercancia.DatosFormulador);
                        }
                        if (mercancia.DatosMaquilador != null || !string.IsNullOrWhiteSpace(mercancia.DatosMaquilador))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DatosMaquilador", mercancia.DatosMaquilador);
                        }
                        if (mercancia.UsoAutorizado != null || !string.IsNullOrWhiteSpace(mercancia.UsoAutorizado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "UsoAutorizado", mercancia.UsoAutorizado);
                        }
                    }

                    // PesoEnKg is written for every goods item with the shared decimal format,
                    // regardless of transport mode.
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(formatNumerosBC).Replace(",", ""));
                    // For air transport, ValorMercancia is written even when it is zero, giving
                    // for example "0.00" with two decimals. For other modes it appears only when
                    // positive.
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null || mercancia.ValorMercancia > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(formatNumerosBC).Replace(",", ""));
                    }
                    // Moneda follows the same rule as ValorMercancia: it is forced for air
                    // transport, otherwise written only when not blank.
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(mercancia.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                    }
                    // International shipments (Sí) write FraccionArancelaria as stored for every
                    // goods item and then consider the extra trade attributes. Domestic shipments
                    // skip the whole group.
                    if (comprobante.Complemento.CartaPorte31.TranspInternac == Entities.Complementos.CartaPorte31.CartaPorteTranspInternac.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);
                        // UUIDComercioExt needs EntradaSalidaMerc equal to Salida and a non-blank
                        // value. For Entrada shipments it is never written.
                        if (comprobante.Complemento.CartaPorte31.EntradaSalidaMerc == Entities.Complementos.CartaPorte31.CartaPorteEntradaSalidaMerc.Salida && !string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                        }
                        // TipoMateria and DescripcionMateria use the same null-decides test as the
                        // COFEPRIS group, so an empty but non-null string is still written.
                        if (mercancia.TipoMateria != null || !string.IsNullOrWhiteSpace(mercancia.TipoMateria))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "TipoMateria", mercancia.TipoMateria);
                        }
                        if (mercancia.DescripcionMateria != null || !string.IsNullOrWhiteSpace(mercancia.DescripcionMateria))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DescripcionMateria", mercancia.DescripcionMateria);
                        }
                    }

                    //<cartaporte31:DocumentacionAduanera>                   
                    if (mercancia.DocumentacionAduanera != null && mercancia.DocumentacionAduanera.Length > 0)
                    {
                        // Each customs document is written as its own DocumentacionAduanera
                        // element directly under Mercancia, with no wrapper. All four attributes
                        // are written unconditionally, so blank ones still appear.
                        foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaDocumentacionAduanera documentacion in mercancia.DocumentacionAduanera)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:DocumentacionAduanera");
                            CfdiWriteAttribute(generar_cadena, writer, "TipoDocumento", documentacion.TipoDocumento);
                            CfdiWriteAttribute(generar_cadena, writer, "NumPedimento", documentacion.NumPedimento);
                            CfdiWriteAttribute(generar_cadena, writer, "IdentDocAduanero", documentacion.IdentDocAduanero);
                            CfdiWriteAttribute(generar_cadena, writer, "RFCImpo", documentacion.RFCImpo);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    //</cartaporte31:DocumentacionAduanera>

                    //<cartaporte31:GuiasIdentificacion>
                    if (mercancia.GuiasIdentificacion != null && mercancia.GuiasIdentificacion.Length > 0)
                    {
                        // Each guide becomes its own GuiasIdentificacion element.
                        // PesoGuiaIdentificacion uses its plain ToString instead of
                        // formatNumerosBC, so its digits are not adjusted to the configured
                        // decimal count and no separators are stripped.
                        foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaGuiasIdentificacion guiadeidentificacion in mercancia.GuiasIdentificacion)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:GuiasIdentificacion");
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", guiadeidentificacion.NumeroGuiaIdentificacion);
                            CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", guiadeidentificacion.DescripGuiaIdentificacion);
                            CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", guiadeidentificacion.PesoGuiaIdentificacion.ToString());
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    //</cartaporte31:GuiasIdentificacion>

                    //<cartaporte31:CantidadTransporta>
                    if (mercancia.CantidadTransporta != null && mercancia.CantidadTransporta.Length > 0)
                    {
                        // CantidadTransporta children are written only when the document has more
                        // than one Destino location. Example: one Origen and two Destino locations
                        // gives FindAll length 2, so the entries are written; with a single
                        // Destino, a filled CantidadTransporta array produces no output.
                        // Array.FindAll throws ArgumentNullException on a null array, so
                        // Ubicaciones must be set whenever a goods item has entries.
                        if (Array.FindAll(comprobante.Complemento.CartaPorte31.Ubicaciones, (x) => x.TipoUbicacion == Entities.Complementos.CartaPorte31.CartaPorteUbicacionTipoUbicacion.Destino).Length > 1)
                        {
                            // One element per entry. IDOrigen and IDDestino are written as stored;
                            // nothing here checks that they match any location's IDUbicacion.
                            foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasMercanciaCantidadTransporta cantidadTransporta in mercancia.CantidadTransporta)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:CantidadTransporta");
                                // Cantidad uses the shared decimal format, like the goods item's
                                // own Cantidad.
                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", cantidadTransporta.Cantidad.ToString(formatNumerosBC).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", cantidadTransporta.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", cantidadTransporta.IDDestino);
                                // CvesTransporte is added only when there are several goods and
                                // CantidadTransporte31(comprobante) returns more than 1.
                                if (comprobante.Complemento.CartaPorte31.Mercancias.Mercancia.Length > 1 && CantidadTransporte31(comprobante) > 1)
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", cantidadTransporta.CvesTransporte);
                                }
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                    //</cartaporte31:CantidadTransporta>

                    //<cartaporte31:DetalleMercancia>
                    if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null)
                    {
                        // When a maritime block exists, every goods item gets a DetalleMercancia
                        // child. mercancia.DetalleMercancia is dereferenced without a check, so
                        // each item must have one in that case.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:DetalleMercancia");
                        CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", mercancia.DetalleMercancia.UnidadPesoMerc);
                        // PesoBruto, PesoNeto and PesoTara are written unconditionally with the
                        // shared decimal format. They are not checked against each other here.
                        CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(formatNumerosBC).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(formatNumerosBC).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(formatNumerosBC).Replace(",", ""));
                        // A zero or negative NumPiezas omits the attribute, while UnidadPesoMerc
                        // and the three weights are always present.
                        if (mercancia.DetalleMercancia.NumPiezas > 0)
                        {
                            // NumPiezas is written as a plain integer, with no decimal places.
                            CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString());
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    //</cartaporte31:DetalleMercancia>

                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }
            //</cartaporte31:Mercancia>

            //<cartaporte31:Autotransporte>
            if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte != null)
            {
                // The mode blocks that follow are independent if checks in a fixed order:
                // Autotransporte, TransporteMaritimo, TransporteAereo, TransporteFerroviario. If
                // several are non-null, each is written in that order. PermSCT and NumPermisoSCT
                // are unconditional here, unlike the maritime block, which tests them for blanks.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Autotransporte");
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.NumPermisoSCT);

                //<cartaporte31:IdentificacionVehicular>
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:IdentificacionVehicular");
                // IdentificacionVehicular is written whenever Autotransporte exists, and its
                // object is read with no null check, so it must be populated. PesoBrutoVehicular
                // uses the decimal format, while AnioModeloVM uses its plain ToString.
                CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);
                CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoVehicular", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.IdentificacionVehicular.PesoBrutoVehicular.ToString(formatNumerosBC).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());
                CfdiWriteEndElement(generar_cadena, writer);
                //</cartaporte31:IdentificacionVehicular>

                //<cartaporte31:Seguros>
                if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros != null)
                {
                    // The Seguros element is optional as a whole. Once it is present,
                    // AseguraRespCivil and PolizaRespCivil are written unconditionally, while the
                    // environmental and cargo insurer and policy fields appear only when not
                    // blank.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Seguros");
                    CfdiWriteAttribute(generar_cadena, writer, "AseguraRespCivil", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.AseguraRespCivil);
                    CfdiWriteAttribute(generar_cadena, writer, "PolizaRespCivil", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PolizaRespCivil);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "AseguraMedAmbiente", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PolizaMedAmbiente", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.AseguraCarga))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "AseguraCarga", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.AseguraCarga);
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PolizaCarga))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PolizaCarga", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PolizaCarga);
                    }
                    // PrimaSeguro is omitted when zero or negative. A positive premium uses the
                    // shared decimal format, for example 850 with two decimals gives "850.00".
                    if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PrimaSeguro > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(formatNumerosBC).Replace(",", ""));
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                //</cartaporte31:Seguros>

                //<cartaporte31:Remolques>
                if (comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Remolques != null && comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Remolques.Length > 0)
                {
                    // Trailers are grouped under a single Remolques wrapper, opened only for a
                    // non-empty array. Each Remolque writes SubTipoRem and Placa as stored.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Remolques");
                    foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasAutotransporteRemolque remolque in comprobante.Complemento.CartaPorte31.Mercancias.Autotransporte.Remolques)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Remolque");
                        CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", remolque.SubTipoRem);
                        CfdiWriteAttribute(generar_cadena, writer, "Placa", remolque.Placa);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                //</cartaporte31:Remolques>
                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:Autotransporte>

            //<cartaporte31:TransporteMaritimo>
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo != null)
            {
                // In the maritime block, the permit, insurer and policy fields are all optional,
                // each skipped when blank. TipoEmbarcacion, Matricula and NumeroOMI come next and
                // are written unconditionally.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:TransporteMaritimo");
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.PermSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.PermSCT);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumPermisoSCT))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumPermisoSCT);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumPolizaSeguro);
                }

                CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Matricula);
                CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumeroOMI);
                // A zero AnioEmbarcacion means the year is left out. Any positive year is written
                // with plain ToString.
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NombreEmbarc);
                }
                // NacionalidadEmbarc, UnidadesDeArqBruto and TipoCarga are unconditional.
                // UnidadesDeArqBruto goes through the shared decimal format, so 1200 with two
                // decimals gives "1200.00".
                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(formatNumerosBC).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.TipoCarga);
                // Eslora, Manga, Calado and Puntal are each compared with a decimal zero literal
                // and written only when positive. A zero measurement is treated as absent rather
                // than emitted as "0.00".
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Eslora > 0.0M)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Eslora.ToString(formatNumerosBC).Replace(",", ""));
                }
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Manga > 0.0M)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Manga.ToString(formatNumerosBC).Replace(",", ""));
                }
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Calado > 0.0M)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Calado.ToString(formatNumerosBC).Replace(",", ""));
                }
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Puntal > 0.0M)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Puntal", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Puntal.ToString(formatNumerosBC).Replace(",", ""));
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.LineaNaviera))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.LineaNaviera);
                }
                // NombreAgenteNaviero and NumAutorizacionNaviero are written unconditionally.
                // NumViaje, NumConocEmbarc and PermisoTempNavegacion that follow appear only when
                // not blank.
                CfdiWriteAttribute(generar_cadena, writer, "NombreAgenteNaviero", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NombreAgenteNaviero);
                CfdiWriteAttribute(generar_cadena, writer, "NumAutorizacionNaviero", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumAutorizacionNaviero);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumViaje))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumViaje", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumViaje);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumConocEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumConocEmbarc", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.NumConocEmbarc);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.PermisoTempNavegacion))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "PermisoTempNavegacion", comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.PermisoTempNavegacion);
                }

                //<cartaporte31:Contenedor>
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                {
                    // Each maritime container is its own Contenedor element directly under
                    // TransporteMaritimo, with no wrapper element. Only TipoContenedor is
                    // unconditional among its attributes.
                    foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoContenedor contenedormaritimo in comprobante.Complemento.CartaPorte31.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        // RemolquesCCP children are written after the Contenedor's own
                        // attributes, since XmlWriter rejects attributes after child content.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Contenedor");
                        // MatriculaContenedor is written only when it has a value.
                        if (!string.IsNullOrWhiteSpace(contenedormaritimo.MatriculaContenedor))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", contenedormaritimo.MatriculaContenedor);
                        }
                        CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", contenedormaritimo.TipoContenedor);
                        if (!string.IsNullOrWhiteSpace(contenedormaritimo.NumPrecinto))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", contenedormaritimo.NumPrecinto);
                        }
                        if (!string.IsNullOrWhiteSpace(contenedormaritimo.IdCCPRelacionado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IdCCPRelacionado", contenedormaritimo.IdCCPRelacionado);
                        }
                        if (!string.IsNullOrWhiteSpace(contenedormaritimo.PlacaVMCCP))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "PlacaVMCCP", contenedormaritimo.PlacaVMCCP);
                        }
                        if (!string.IsNullOrWhiteSpace(contenedormaritimo.FechaCertificacionCCP))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "FechaCertificacionCCP", contenedormaritimo.FechaCertificacionCCP);
                        }
                        if (contenedormaritimo.RemolquesCCP != null && contenedormaritimo.RemolquesCCP.Length > 0)
                        {
                            foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteMaritimoRemolqueCCP remolqueccp in contenedormaritimo.RemolquesCCP)
                            {
                                // Each trailer entry becomes its own RemolquesCCP element under
                                // the container, with no grouping wrapper. This differs from
                                // Autotransporte, where Remolque items sit inside one Remolques
                                // element.
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:RemolquesCCP");
                                CfdiWriteAttribute(generar_cadena, writer, "SubTipoRemCCP", remolqueccp.SubTipoRemCCP);
                                CfdiWriteAttribute(generar_cadena, writer, "PlacaCCP", remolqueccp.PlacaCCP);
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                //</cartaporte31:Contenedor>
                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:TransporteMaritimo>

            //<cartaporte31:TransporteAereo>
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo != null)
            {
                // In the air block, PermSCT and NumPermisoSCT are unconditional, as are NumeroGuia
                // and CodigoTransportista further down. The aircraft registration, insurer, policy
                // and place of contract are written only when not blank.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:TransporteAereo");
                CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.PermSCT);
                CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NumPermisoSCT);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.MatriculaAeronave))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.MatriculaAeronave);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NumPolizaSeguro);
                }
                CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NumeroGuia);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.LugarContrato))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.LugarContrato);
                }
                CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.CodigoTransportista);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.RFCEmbarcador);
                }
                // Uses the same trimmed, upper-cased RFC comparison as the locations. On a match,
                // both shipper tax fields are written as stored, even when blank; RFCEmbarcador
                // itself was already written by the block above.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.RFCEmbarcador) && comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.RFCEmbarcador.Trim().ToUpper() == "XEXX010101000")
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NombreEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte31.Mercancias.TransporteAereo.NombreEmbarcador);
                }
                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:TransporteAereo>

            //<cartaporte31:TransporteFerroviario>
            if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario != null)
            {
                // TipoDeServicio and TipoDeTrafico are unconditional. The insurer and policy
                // attributes depend on being non-blank.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:TransporteFerroviario");
                CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.TipoDeServicio);
                CfdiWriteAttribute(generar_cadena, writer, "TipoDeTrafico", comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.TipoDeTrafico);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.NombreAseg))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.NombreAseg);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                }

                //<cartaporte31:DerechosDePaso>
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    // Each right-of-way entry is its own DerechosDePaso element directly under
                    // TransporteFerroviario. KilometrajePagado uses the shared decimal format, for
                    // example 42.5 with two decimals gives "42.50".
                    foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso derechospaso in comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:DerechosDePaso");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", derechospaso.TipoDerechoDePaso);
                        CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", derechospaso.KilometrajePagado.ToString(formatNumerosBC).Replace(",", ""));
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                //</cartaporte31:DerechosDePaso>

                //<cartaporte31:Carro>
                if (comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    // Each rail car writes its four attributes unconditionally. Its Contenedor
                    // children come afterwards, because once a child element has been started, no
                    // more attributes can be added to the car.
                    foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarro carro in comprobante.Complemento.CartaPorte31.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Carro");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", carro.TipoCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", carro.MatriculaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", carro.GuiaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", carro.ToneladasNetasCarro.ToString(formatNumerosBC).Replace(",", ""));

                        //<cartaporte31:Contenedor>
                        if (carro.Contenedor != null && carro.Contenedor.Length > 0)
                        {
                            // A rail container carries TipoContenedor and two weights with the
                            // shared decimal format. Unlike the maritime Contenedor, it has no
                            // optional attributes or children.
                            foreach (Entities.Complementos.CartaPorte31.CartaPorteMercanciasTransporteFerroviarioCarroContenedor contenedorferroviario in carro.Contenedor)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Contenedor");
                                CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", contenedorferroviario.TipoContenedor);
                                CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", contenedorferroviario.PesoContenedorVacio.ToString(formatNumerosBC).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", contenedorferroviario.PesoNetoMercancia.ToString(formatNumerosBC).Replace(",", ""));
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        //</cartaporte31:Contenedor>
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                //</cartaporte31:Carro>
                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:TransporteFerroviario>
            CfdiWriteEndElement(generar_cadena, writer);
            //</cartaporte31:Mercancias>

            //<cartaporte31:FiguraTransporte>
            if (comprobante.Complemento.CartaPorte31.FiguraTransporte != null && comprobante.Complemento.CartaPorte31.FiguraTransporte.Length > 0)
            {
                // The FiguraTransporte wrapper is opened only for a non-empty array, so a null or
                // empty array leaves no FiguraTransporte element at all. Each entry becomes one
                // TiposFigura child.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:FiguraTransporte");

                foreach (Entities.Complementos.CartaPorte31.CartaPorteTiposFigura figuratransporte in comprobante.Complemento.CartaPorte31.FiguraTransporte)
                {
                    //<cartaporte31:TiposFigura>
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:TiposFigura");
                    // TipoFigura and NombreFigura are unconditional. RFCFigura and NumLicencia
                    // appear only when not blank, so a figure with neither still gets a valid
                    // element.
                    CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", figuratransporte.TipoFigura);
                    if (!string.IsNullOrWhiteSpace(figuratransporte.RFCFigura))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", figuratransporte.RFCFigura);
                    }
                    if (!string.IsNullOrWhiteSpace(figuratransporte.NumLicencia))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", figuratransporte.NumLicencia);
                    }

                    CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", figuratransporte.NombreFigura);
                    // Same trimmed, upper-cased comparison as for locations. For a blank
                    // RFCFigura, IsNullOrWhiteSpace short-circuits the test, so Trim is never
                    // called on null.
                    if (!string.IsNullOrWhiteSpace(figuratransporte.RFCFigura) && figuratransporte.RFCFigura.Trim().ToUpper() == "XEXX010101000")
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", figuratransporte.NumRegIdTribFigura);
                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", figuratransporte.ResidenciaFiscalFigura);
                    }

                    //<cartaporte31:PartesTransporte>
                    if (figuratransporte.PartesTransporte != null && figuratransporte.PartesTransporte.Length > 0)
                    {
                        // Each part is its own PartesTransporte element holding a single
                        // ParteTransporte attribute, written as stored.
                        foreach (Entities.Complementos.CartaPorte31.CartaPorteTiposFiguraPartesTransporte parte in figuratransporte.PartesTransporte)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:PartesTransporte");
                            CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", parte.ParteTransporte);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    //</cartaporte31:PartesTransporte>

                    //<cartaporte31:Domicilio>
                    if (figuratransporte.Domicilio != null)
                    {
                        // Here Domicilio is optional and a null address simply skips the element.
                        // The Ubicacion path above has no such check, so only figures may lack an
                        // address.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte31:Domicilio");
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.Calle))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Calle", figuratransporte.Domicilio.Calle);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.NumeroExterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", figuratransporte.Domicilio.NumeroExterior);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.NumeroInterior))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", figuratransporte.Domicilio.NumeroInterior);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.Colonia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Colonia", figuratransporte.Domicilio.Colonia);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.Localidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Localidad", figuratransporte.Domicilio.Localidad);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.Referencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Referencia", figuratransporte.Domicilio.Referencia);
                        }
                        if (!string.IsNullOrWhiteSpace(figuratransporte.Domicilio.Municipio))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Municipio", figuratransporte.Domicilio.Municipio);
                        }
                        // As in the location address, Estado, Pais and CodigoPostal are always
                        // written, even blank, while the street-level fields above are skipped
                        // when blank.
                        CfdiWriteAttribute(generar_cadena, writer, "Estado", figuratransporte.Domicilio.Estado);
                        CfdiWriteAttribute(generar_cadena, writer, "Pais", figuratransporte.Domicilio.Pais);
                        CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", figuratransporte.Domicilio.CodigoPostal);
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    //</cartaporte31:Domicilio>
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                //</cartaporte31:TiposFigura>
                CfdiWriteEndElement(generar_cadena, writer);
            }
            //</cartaporte31:FiguraTransporte>

            CfdiWriteEndElement(generar_cadena, writer);
        }
    }
}
