/*
 * Writes the CartaPorte 2.0 complement of a Comprobante as nested cartaporte20 elements. It does
 * this through the class's CfdiWriteStartElement, CfdiWriteAttribute and CfdiWriteEndElement
 * helpers, handing each call the same generar_cadena flag and XmlTextWriter. Output follows a
 * fixed order: the root attributes, the Ubicaciones list, then the Mercancias block (each
 * Mercancia, then one element per transport mode that is set), and finally FiguraTransporte.
 * Whether Autotransporte, TransporteMaritimo, TransporteAereo and TransporteFerroviario are null
 * decides many attributes long before their own elements are reached. Each start call is paired
 * with an end call in the same branch, which keeps the writer's nesting balanced.
 */
using System;
using System.Xml;
using System.Net.Mail;
using System.ServiceModel;
using System.Security.Cryptography;
using System.Xml.Serialization;

using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Cfd33.Nomina;
using CFDLib.Entities.Complementos.Nomina;
using CFDLib.Entities.Complementos.TimbreFiscal;
using CFDLib.Entities.Complementos.PagosGateway;
using CFDLib.Entities.Complementos.TimbreFiscal.v11;
using CFDLib.Entities.Complementos.Nomina.v12;
using EntidadesCartaPorte20 = CFDLib.Entities.Complementos.CartaPorte20;
using SATCertificado33Master;
using Export2Word;
using DevExpress.XtraCharts;
using Ionic.Zip;
using DevExpress.XtraPrinting;
using CFDLib.Clases;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Emits the complement for one comprobante, reading only
        /// comprobante.Complemento.CartaPorte20 and its children. CantidadDecimales sets how many
        /// decimals each formatted quantity, weight, distance and amount gets. Nothing is written
        /// when the flag is false or when the comprobante, its Complemento or the CartaPorte20
        /// object is null; the method then just returns.
        /// </summary>
        public void CartaPorte20(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // The && checks run left to right, so Complemento is tested for null before its
            // CartaPorte20 property is read. Because generar_cadena is part of this guard, a false
            // flag produces no output from this method at all.
            if (comprobante != null && comprobante.Complemento != null && generar_cadena && comprobante.Complemento.CartaPorte20 != null)
            {
                // Standard "N" numeric format with the given decimal count, which inserts group
                // separators; each use below strips commas with Replace. Example with
                // CantidadDecimales 2 under a culture that groups with commas: 12345.678 formats
                // as "12,345.68" and becomes "12345.68"; with 0 decimals it becomes "12346".
                string format = $"N{CantidadDecimales}";
                // Opens the root element. It stays open until the last CfdiWriteEndElement of the
                // guarded block, so every element written below nests inside it.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CartaPorte");
                CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte20.Version);
                // Enum ToString yields the member name, so the attribute text is exactly the
                // identifier, for example "Sí" with its accent, or "No".
                CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte20.TranspInternac.ToString());
                // The three cross-border attributes are written only when TranspInternac is Sí;
                // for No they are left out entirely. EntradaSalidaMerc is rendered by enum member
                // name, while ViaEntradaSalida and PaisOrigenDestino are passed as stored.
                if (comprobante.Complemento.CartaPorte20.TranspInternac == EntidadesCartaPorte20.CartaPorteTranspInternac.Sí)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte20.EntradaSalidaMerc.ToString());
                    CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte20.ViaEntradaSalida);
                    CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte20.PaisOrigenDestino);
                }
                // TotalDistRec appears only when road (Autotransporte) or rail transport is set; a
                // shipment that is only maritime or air omits it even if a value is stored.
                // Mercancias must be non-null here because it is dereferenced directly.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null
                    || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte20.TotalDistRec.ToString(format).Replace(",", ""));
                }
                // A null or empty Ubicaciones array skips the whole wrapper, so no empty element
                // is emitted; the Mercancias block below is written either way.
                if (comprobante.Complemento.CartaPorte20.Ubicaciones != null && comprobante.Complemento.CartaPorte20.Ubicaciones.Length > 0)
                {
                    // The wrapper opens once, and each loop pass adds one Ubicacion child to it.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicaciones");
                    foreach (EntidadesCartaPorte20.CartaPorteUbicacion ubicacion in comprobante.Complemento.CartaPorte20.Ubicaciones)
                    {
                        // Each location gets its own Ubicacion element, opened here and closed at
                        // the end of the loop body after its optional Domicilio child.
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicacion");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", ubicacion.TipoUbicacion.ToString());
                        // Evaluated for each location but depends only on the goods list:
                        // IDUbicacion is written when at least one Mercancia has a non-empty
                        // CantidadTransporta array. Example: goods A with two entries and goods B
                        // with none gives true, so every location gets IDUbicacion; with no
                        // entries anywhere, no location gets it. Array.Exists needs the Mercancia
                        // array itself to be non-null.
                        bool hay_cantidad_transporta = Array.Exists(comprobante.Complemento.CartaPorte20.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0);
                        if (hay_cantidad_transporta)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", ubicacion.IDUbicacion);
                        }
                        // Written for every location with no blank check, unlike the name that
                        // follows.
                        CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", ubicacion.RFCRemitenteDestinatario);
                        // The name is optional: a null, empty or whitespace-only value leaves the
                        // attribute out.
                        if (!string.IsNullOrWhiteSpace(ubicacion.NombreRemitenteDestinatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", ubicacion.NombreRemitenteDestinatario);
                        }
                        // The RFC is trimmed and upper-cased before the comparison, so "
                        // xexx010101000 " also matches. Only for that literal are the foreign
                        // registration number and fiscal residence written, and both are then
                        // written without a blank check.
                        if (!string.IsNullOrWhiteSpace(ubicacion.RFCRemitenteDestinatario) && ubicacion.RFCRemitenteDestinatario.Trim().ToUpper()=="XEXX010101000")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.NumRegIdTrib);
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.ResidenciaFiscal);
                        }
                        // NumEstacion is tied to rail, maritime or air transport; when only road
                        // transport is set it is omitted.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null
                            || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null
                            || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.NumEstacion);
                        }
                        // Gated on the stored NumEstacion being non-blank, independent of which
                        // transport modes are set.
                        if (!string.IsNullOrWhiteSpace(ubicacion.NumEstacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.NombreEstacion);
                        }
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                        {
                            // Enum ToString writes the member name of NavegacionTrafico; only
                            // maritime shipments carry it.
                            CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.NavegacionTrafico.ToString());
                        }
                        // Written for every location and passed as stored, so its text format is
                        // whatever the entity holds.
                        CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", ubicacion.FechaHoraSalidaLlegada);
                        // The decision depends on TranspInternac. For a domestic trip,
                        // TipoEstacion follows the transport mode (rail, maritime or air); for an
                        // international one, it follows the location's address alone. Example:
                        // international with Domicilio.Pais "MEX" gives true, while Pais "USA" or
                        // a missing Domicilio gives false.
                        bool mostrar_tipo_estacion = false;
                        if (comprobante.Complemento.CartaPorte20.TranspInternac == EntidadesCartaPorte20.CartaPorteTranspInternac.No)
                        {
                            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null
                                || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null
                                || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                            {
                                mostrar_tipo_estacion = true;
                            }
                        }
                        else
                        {
                            // The comparison is exact and case-sensitive with no trim, so "mex" or
                            // "MEX " does not match. The null check keeps a location without an
                            // address from throwing here.
                            if (ubicacion.Domicilio!=null && ubicacion.Domicilio.Pais == "MEX")
                            {
                                mostrar_tipo_estacion = true;
                            }
                        }
                        if (mostrar_tipo_estacion)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", ubicacion.TipoEstacion);
                        }
                        // DistanciaRecorrida is written only on Destino locations, and only for
                        // road or rail shipments, the same pair of modes that controls
                        // TotalDistRec at the root.
                        if (ubicacion.TipoUbicacion == EntidadesCartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino)
                        {
                            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null
                                || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                            {
                                // Uses the shared format; with 2 decimals, a distance of 1250
                                // becomes "1250.00".
                                CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", ubicacion.DistanciaRecorrida.ToString(format).Replace(",", ""));
                            }
                        }

                        bool mostrar_domicilio = true;
                        // For rail transport, a location whose TipoEstacion is "02" gets no
                        // Domicilio element. Every other case writes the address when one is set.
                        if (ubicacion.TipoEstacion == "02" && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                        {
                            mostrar_domicilio = false;
                        }

                        // Even when mostrar_domicilio is true, a null Domicilio writes nothing.
                        // Inside, the seven street-level fields are optional and skipped when
                        // blank, while Estado, Pais and CodigoPostal are written unconditionally.
                        // FiguraTransporte addresses further down use the same layout.
                        if (mostrar_domicilio && ubicacion.Domicilio != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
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
                            CfdiWriteAttribute(generar_cadena, writer, "Estado", ubicacion.Domicilio.Estado);
                            CfdiWriteAttribute(generar_cadena, writer, "Pais", ubicacion.Domicilio.Pais);
                            CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", ubicacion.Domicilio.CodigoPostal);
                            // Closes Domicilio before the Ubicacion end below; swapping these two
                            // calls would leave the address outside its location.
                            CfdiWriteEndElement(generar_cadena, writer);
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes the Ubicaciones wrapper once all locations are written, so Mercancias
                    // becomes its sibling under the root rather than its child.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                
                // Mercancias is written unconditionally inside the guard. It stays open through
                // the goods and all transport-mode elements and is closed only after
                // TransporteFerroviario.
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancias");
                // Gross total weight and its unit are written unconditionally; net total weight
                // below appears only for maritime or rail shipments.
                CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoBrutoTotal.ToString(format).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte20.Mercancias.UnidadPeso);
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null
                    || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario !=null)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoNetoTotal.ToString(format).Replace(",", ""));
                }
                // Written with plain ToString rather than the shared format, so no fixed decimals
                // or grouping are applied.
                CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte20.Mercancias.NumTotalMercancias.ToString());
                // CargoPorTasacion needs both air transport and a positive value; zero or negative
                // values are left out even for air.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null
                    && comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion.ToString(format).Replace(",", ""));
                }
                // A null or empty goods list still writes the Mercancias attributes and transport
                // elements, just with no Mercancia children.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 0)
                {
                    foreach (EntidadesCartaPorte20.CartaPorteMercanciasMercancia mercancia in comprobante.Complemento.CartaPorte20.Mercancias.Mercancia)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancia");
                        // BienesTransp, Descripcion, Cantidad, ClaveUnidad and PesoEnKg are
                        // written for every goods line; the other attributes depend on the
                        // transport mode or on whether a value is blank.
                        CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);
                        // ClaveSTCC needs both rail transport and a non-blank value.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                        {
                            if (!string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                            }
                        }
                        CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                        // Quantity uses the shared format; with 3 decimals, 1500 becomes
                        // "1500.000".
                        CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(format).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);
                        if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                        }
                        // Dimensiones needs a non-blank value and either road or air transport;
                        // rail or maritime shipments drop it even when it is filled.
                        if (!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                        {
                            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null
                                || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                            }
                        }
                        // The attribute appears when the Specified flag is set, or when the value
                        // is Sí even without the flag. Any other value is written only when
                        // Specified is true. The text is the enum member name.
                        if (mercancia.MaterialPeligrosoSpecified || mercancia.MaterialPeligroso == EntidadesCartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                        }
                        // The hazardous-material details depend on the Sí value.
                        // CveMaterialPeligroso is written as given, Embalaje follows only when
                        // that key is non-blank, and DescripEmbalaje additionally needs its own
                        // value.
                        if (mercancia.MaterialPeligroso == EntidadesCartaPorte20.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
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
                        CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(format).Replace(",", ""));
                        // For air shipments ValorMercancia is written even when zero, for example
                        // "0.00" with 2 decimals; for other modes only a positive value appears.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null
                            || mercancia.ValorMercancia > 0)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(format).Replace(",", ""));
                        }
                        // Moneda follows the same pattern: air shipments always carry it, other
                        // modes only when it is non-blank.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null
                            || !string.IsNullOrWhiteSpace(mercancia.Moneda))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                        }
                        // International goods get FraccionArancelaria unconditionally.
                        // UUIDComercioExt also requires the root EntradaSalidaMerc to be Salida
                        // and a non-blank value, so any other direction never carries it.
                        if (comprobante.Complemento.CartaPorte20.TranspInternac == EntidadesCartaPorte20.CartaPorteTranspInternac.Sí)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);
                            if (comprobante.Complemento.CartaPorte20.EntradaSalidaMerc == EntidadesCartaPorte20.CartaPorteEntradaSalidaMerc.Salida)
                            {
                                if (!string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                                }
                            }
                        }
                        // Pedimentos uses a wrapper element with one Pedimento child per entry; a
                        // null or empty array writes no wrapper.
                        if (mercancia.Pedimentos != null && mercancia.Pedimentos.Length > 0)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimentos");
                            foreach (EntidadesCartaPorte20.CartaPorteMercanciasMercanciaPedimentos pedimento in mercancia.Pedimentos)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimento");
                                CfdiWriteAttribute(generar_cadena, writer, "Pedimento", pedimento.Pedimento);
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                        // Unlike Pedimentos, guides have no wrapper: each array item becomes a
                        // sibling GuiasIdentificacion element directly under the Mercancia.
                        if (mercancia.GuiasIdentificacion != null && mercancia.GuiasIdentificacion.Length > 0)
                        {
                            foreach (EntidadesCartaPorte20.CartaPorteMercanciasMercanciaGuiasIdentificacion guiaidentificacion in mercancia.GuiasIdentificacion)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:GuiasIdentificacion");
                                // These attributes are written on each guide's own
                                // GuiasIdentificacion element.
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", guiaidentificacion.NumeroGuiaIdentificacion);
                                CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", guiaidentificacion.DescripGuiaIdentificacion);
                                // The weight is converted with plain ToString rather than the
                                // shared format, so it has no fixed decimal count and follows the
                                // current culture's default formatting.
                                CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", guiaidentificacion.PesoGuiaIdentificacion.ToString());
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        // CantidadTransporta entries are emitted only when the shipment has more
                        // than one Destino location.
                        if (mercancia.CantidadTransporta != null && mercancia.CantidadTransporta.Length > 0)
                        {
                            // FindAll returns a new array holding the Destino locations, so its
                            // Length is the destination count. Example: one origin and two
                            // destinations give 2, so each CantidadTransporta entry is written;
                            // with a single Destino, nothing is emitted for this goods line.
                            var ubicaciones_destino = Array.FindAll(comprobante.Complemento.CartaPorte20.Ubicaciones, x => x.TipoUbicacion == EntidadesCartaPorte20.CartaPorteUbicacionTipoUbicacion.Destino);
                            //Si número de ubicaciones de destino es 1, no es necesario mostrarla 
                            if (ubicaciones_destino.Length > 1)
                            {
                                foreach (var en in mercancia.CantidadTransporta)
                                {
                                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CantidadTransporta");
                                    // Each entry's Cantidad uses the shared format; IDOrigen and
                                    // IDDestino are written as stored.
                                    CfdiWriteAttribute(generar_cadena, writer, "Cantidad", en.Cantidad.ToString(format).Replace(",",""));
                                    CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", en.IDOrigen);
                                    CfdiWriteAttribute(generar_cadena, writer, "IDDestino", en.IDDestino);
                                    // Evaluated for each entry but depends only on the
                                    // comprobante: CvesTransporte is written when there is more
                                    // than one goods line and CantidadTransporte(comprobante)
                                    // returns more than 1. Example: 2 goods lines and a result of
                                    // 2 write it. With 1 goods line it is omitted, and && skips
                                    // the call entirely.
                                    bool mostrar_cvestransporte = (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 1 && CantidadTransporte(comprobante) > 1) ? true : false;
                                    if (mostrar_cvestransporte)
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", en.CvesTransporte);
                                    }
                                    CfdiWriteEndElement(generar_cadena, writer);
                                }
                            }
                        }
                        // Maritime shipments add a DetalleMercancia child to every goods line, so
                        // in that mode each Mercancia needs a non-null DetalleMercancia object.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DetalleMercancia");
                            CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", mercancia.DetalleMercancia.UnidadPesoMerc);
                            // Gross, net and tare weights all use the shared format; with 2
                            // decimals, 20 becomes "20.00".
                            CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(format).Replace(",",""));
                            CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(format).Replace(",", ""));
                            CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(format).Replace(",", ""));
                            // The piece count is written only when it is positive, as a whole
                            // number.
                            if (mercancia.DetalleMercancia.NumPiezas > 0)
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString());
                            }
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                        // Closes Mercancia after all its children, which keeps Pedimentos, guides,
                        // CantidadTransporta and DetalleMercancia nested inside it in that order.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                // The road block writes permit data, then a mandatory IdentificacionVehicular
                // child, then optional Seguros and Remolques; element order inside Autotransporte
                // follows these calls.
                if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Autotransporte");
                    CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.PermSCT);
                    CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.NumPermisoSCT);
                    // IdentificacionVehicular is dereferenced without a check, so it must be set
                    // whenever Autotransporte is.
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:IdentificacionVehicular");
                    CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);
                    CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
                    // The model year goes through plain ToString, with no decimal format.
                    CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());
                    CfdiWriteEndElement(generar_cadena, writer);
                    // A null Seguros skips the insurance element. When present, the
                    // civil-liability insurer and policy are written as given, while the
                    // environmental and cargo pairs are each optional.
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
                        // PrimaSeguro appears only when positive, using the shared format; zero is
                        // treated as not provided.
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro > 0)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(format).Replace(",",""));
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Trailers use a Remolques wrapper with one Remolque child each and are
                    // skipped when the array is null or empty.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques != null && comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques.Length > 0)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolques");
                        foreach (var remolque in comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolque");
                            CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", remolque.SubTipoRem);
                            CfdiWriteAttribute(generar_cadena, writer, "Placa", remolque.Placa);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes Autotransporte; the transport-mode elements are written as siblings
                    // inside Mercancias.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // In the maritime block, blank optional strings and non-positive numbers are
                // omitted. Vessel type, Matricula, NumeroOMI, nationality, UnidadesDeArqBruto,
                // TipoCarga, NumCertITC and the agent fields are written unconditionally.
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
                    // AnioEmbarcacion is dropped when zero or less, so 0 acts as unset; otherwise
                    // it is written via plain ToString.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                    }
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc);
                    }
                    CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                    // UnidadesDeArqBruto uses the shared format with no positive check, so 0 is
                    // still written, for example as "0.00".
                    CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(format).Replace(",",""));
                    CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoCarga);
                    CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumCertITC);
                    // Eslora, Manga and Calado each appear only when positive; with 2 decimals, an
                    // Eslora of 199.5 writes "199.50".
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora.ToString(format).Replace(",",""));
                    }
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga.ToString(format).Replace(",", ""));
                    }
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado.ToString(format).Replace(",", ""));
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
                    // Maritime containers sit directly under TransporteMaritimo with no wrapper.
                    // Each has MatriculaContenedor and TipoContenedor plus an optional
                    // NumPrecinto.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                    {
                        foreach (var container in comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                            CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", container.MatriculaContenedor);
                            CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", container.TipoContenedor);
                            if (!string.IsNullOrWhiteSpace(container.NumPrecinto))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", container.NumPrecinto);
                            }
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // In the air block, PermSCT, NumPermisoSCT, NumeroGuia and CodigoTransportista are
                // written unconditionally; the remaining strings are skipped when blank.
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
                    // Same trimmed, upper-cased literal test as for locations: only that
                    // RFCEmbarcador value brings in NumRegIdTribEmbarc and ResidenciaFiscalEmbarc,
                    // written without blank checks. The leading blank check keeps a null RFC from
                    // throwing on Trim.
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
                // In the rail block, TipoDeServicio and TipoDeTrafico are unconditional, and
                // DerechosDePaso and Carro entries are written as repeated siblings without a
                // wrapper.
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
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                    {
                        foreach (var derecho in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DerechosDePaso");
                            CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", derecho.TipoDerechoDePaso);
                            // KilometrajePagado uses the shared format; with 2 decimals, 35
                            // becomes "35.00".
                            CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", derecho.KilometrajePagado.ToString(format).Replace(",",""));
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro.Length > 0)
                    {
                        foreach (var carro in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro)
                        {
                            // Each Carro carries its own nested Contenedor children, with a
                            // different attribute set from the maritime ones: type plus empty and
                            // net weights, and no MatriculaContenedor.
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Carro");
                            CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", carro.TipoCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", carro.MatriculaCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", carro.GuiaCarro);
                            CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", carro.ToneladasNetasCarro.ToString(format).Replace(",",""));
                            if (carro.Contenedor != null && carro.Contenedor.Length > 0)
                            {
                                foreach (var container in carro.Contenedor)
                                {
                                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                                    CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", container.TipoContenedor);
                                    CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", container.PesoContenedorVacio.ToString(format).Replace(",",""));
                                    CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", container.PesoNetoMercancia.ToString(format).Replace(",",""));
                                    CfdiWriteEndElement(generar_cadena, writer);
                                }
                            }
                            // Closes Carro after its containers, so they nest inside the car they
                            // belong to.
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes Mercancias. It must come after all four transport-mode elements so they
                // nest inside it, and before FiguraTransporte so that block becomes its sibling.
                CfdiWriteEndElement(generar_cadena, writer);
                // FiguraTransporte uses a wrapper with one TiposFigura child per figure; a null or
                // empty array skips it.
                if (comprobante.Complemento.CartaPorte20.FiguraTransporte != null && comprobante.Complemento.CartaPorte20.FiguraTransporte.Length > 0)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:FiguraTransporte");
                    foreach (var figura in comprobante.Complemento.CartaPorte20.FiguraTransporte)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TiposFigura");
                        // TipoFigura is the only unconditional attribute here; RFCFigura,
                        // NumLicencia and NombreFigura are each skipped when blank.
                        CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", figura.TipoFigura);
                        if (!string.IsNullOrWhiteSpace(figura.RFCFigura))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", figura.RFCFigura);
                        }
                        if (!string.IsNullOrWhiteSpace(figura.NumLicencia))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", figura.NumLicencia);
                        }
                        if (!string.IsNullOrWhiteSpace(figura.NombreFigura))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", figura.NombreFigura);
                        }
                        // Same trimmed, upper-cased literal test as elsewhere, applied to
                        // RFCFigura; on a match, both foreign fields are written without blank
                        // checks.
                        if (!string.IsNullOrWhiteSpace(figura.RFCFigura) && figura.RFCFigura.Trim().ToUpper()=="XEXX010101000")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", figura.NumRegIdTribFigura);
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", figura.ResidenciaFiscalFigura);
                        }
                        // Each PartesTransporte entry becomes its own sibling element with a
                        // single attribute and no wrapper.
                        if (figura.PartesTransporte != null && figura.PartesTransporte.Length > 0)
                        {
                            foreach (var parte in figura.PartesTransporte)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:PartesTransporte");
                                CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", parte.ParteTransporte);
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        // Same address layout as for locations: optional street-level fields, then
                        // Estado, Pais and CodigoPostal written unconditionally.
                        if (figura.Domicilio != null)
                        {
                            CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.Calle))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Calle", figura.Domicilio.Calle);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.NumeroExterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", figura.Domicilio.NumeroExterior);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.NumeroInterior))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", figura.Domicilio.NumeroInterior);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.Colonia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Colonia", figura.Domicilio.Colonia);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.Localidad))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Localidad", figura.Domicilio.Localidad);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.Referencia))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Referencia", figura.Domicilio.Referencia);
                            }
                            if (!string.IsNullOrWhiteSpace(figura.Domicilio.Municipio))
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "Municipio", figura.Domicilio.Municipio);
                            }
                            CfdiWriteAttribute(generar_cadena, writer, "Estado", figura.Domicilio.Estado);
                            CfdiWriteAttribute(generar_cadena, writer, "Pais", figura.Domicilio.Pais);
                            CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", figura.Domicilio.CodigoPostal);
                            CfdiWriteEndElement(generar_cadena, writer);
                        }
                        // Closes TiposFigura after its parts and address, so the next figure
                        // starts as a sibling.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                    CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes the CartaPorte root opened at the start of the guarded block; an
                // unbalanced start call anywhere above would make this close the wrong element.
                CfdiWriteEndElement(generar_cadena, writer);
            }
        }
    }
}
