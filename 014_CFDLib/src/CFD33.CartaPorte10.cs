/*
 * Writes the Carta Porte complement of a version 3.3 voucher from the Comprobante model through
 * three helpers, CfdiWriteStartElement, CfdiWriteAttribute and CfdiWriteEndElement, each given the
 * same generar_cadena flag and writer, so one walk of the model serves both output modes. The walk
 * has a fixed order: header attributes, Ubicaciones with each location's Origen, Destino and
 * Domicilio, then Mercancias with every goods item and one element per transport mode present,
 * then FiguraTransporte. Which attributes appear depends mainly on which of the four transport
 * objects are non-null and on TranspInternac. Each start call is paired with an end call, so
 * output nesting follows code nesting.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

using Org.BouncyCastle.X509;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Cms;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.Crypto;

using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using DevExpress.XtraCharts;
using DevExpress.Utils.Svg;

using CfdiVal;

namespace CFDLib
{
    /// <summary>
    /// Clase con generación del XML (Anexo 20 - Versión 3.3)
    /// </summary>
    public partial class CFD33
    {
        /// <summary>
        /// Emits the waybill for one voucher. generar_cadena and writer are passed unchanged to
        /// every helper call, so the order of calls here is the order in which elements and
        /// attribute values come out in either mode. CantidadDecimales sets the decimal places of
        /// every decimal attribute through the single format string built below.
        /// </summary>
        public void CartaPorte(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Returns without writing when there is no voucher, no complement or no waybill,
            // whether the XML or the chain is being produced. Past this point the waybill and its
            // Mercancias are read without further null checks.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte == null)
                return;

            // Builds a standard .NET "N" format string, for example "N2" when CantidadDecimales is
            // 2. Under a culture whose group separator is a comma, 1234.5 becomes "1,234.50", and
            // each later Replace(",", "") turns it into "1234.50". With 0 decimals the format is
            // "N0" and 12.6 is rounded to "13".
            string formato = string.Format("N{0}", CantidadDecimales);

            // Opens the root complement element. The final end call at the bottom of the method
            // closes it, and everything written in between nests inside it.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CartaPorte");
            // Version is written exactly as stored. No default value is supplied here.
            CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte.Version);

            // ToString on the enum gives the member name, so the attribute value is the name of
            // the member, such as No. Later branches compare against the same No member, so the
            // attribute and the conditional blocks always agree.
            CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte.TranspInternac.ToString());

            // Entry/exit direction and route are written only when TranspInternac is not No. A
            // domestic waybill leaves both attributes out.
            if (comprobante.Complemento.CartaPorte.TranspInternac != Entities.Complementos.CartaPorte.CartaPorteTranspInternac.No)
            {
                CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte.EntradaSalidaMerc.ToString());
                CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte.ViaEntradaSalida);
            }

            // The total route distance is written only when road or rail transport is present. A
            // waybill with only maritime or air transport leaves TotalDistRec out.
            if(comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte.TotalDistRec.ToString(formato).Replace(",", ""));

            // When Ubicaciones is null or empty, no Ubicaciones element is written. Mercancias is
            // still written further down either way.
            if (comprobante.Complemento.CartaPorte.Ubicaciones != null && comprobante.Complemento.CartaPorte.Ubicaciones.Length > 0)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicaciones");

                // Each location becomes one Ubicacion element. Its children are written in a fixed
                // order: Origen, then Destino, then Domicilio, each one optional under its own
                // rule.
                foreach (var ubicacion in comprobante.Complemento.CartaPorte.Ubicaciones)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Ubicacion");

                    // boolEstacion decides whether TipoEstacion is written. For a domestic waybill
                    // (TranspInternac is No), it is written when rail, maritime or air transport
                    // exists, so a road-only domestic trip omits it. For an international waybill,
                    // it is written only when this location's Domicilio exists and has Pais "MEX",
                    // whatever the transport mode.
                    bool boolEstacion = false;
                    if (comprobante.Complemento.CartaPorte.TranspInternac == Entities.Complementos.CartaPorte.CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null
                            || comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null
                            || comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            boolEstacion = true;
                        }
                    } else if (ubicacion.Domicilio != null && ubicacion.Domicilio.Pais == "MEX")
                    {
                        boolEstacion = true;
                    }

                    if (boolEstacion)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", ubicacion.TipoEstacion);
                    }

                    // DistanciaRecorrida needs road or rail transport and a Destino on this
                    // location. A location that holds only an Origen never carries a distance,
                    // even when its DistanciaRecorrida value is set.
                    if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {                        
                        if (ubicacion.Destino != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", ubicacion.DistanciaRecorrida.ToString(formato).Replace(",", ""));
                        }
                    }

                    // The Origen element is written only for locations that have one. Its
                    // attributes come out in a fixed sequence that ends with FechaHoraSalida.
                    if (ubicacion.Origen != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Origen");
                        // IDOrigen is written when at least one goods item carries
                        // CantidadTransporta entries. Array.Exists throws ArgumentNullException on
                        // a null array, so Mercancias.Mercancia must be non-null whenever a
                        // location has an Origen.
                        if (Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", ubicacion.Origen.IDOrigen);
                        }

                        // The sender's RFC is written when ResidenciaFiscal is blank or "MEX". A
                        // foreign residence leaves RFCRemitente out, and the branch below writes
                        // NumRegIdTrib in its place.
                        if (string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) || ubicacion.Origen.ResidenciaFiscal == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCRemitente", ubicacion.Origen.RFCRemitente);
                        }

                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NombreRemitente))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreRemitente", ubicacion.Origen.NombreRemitente);
                        }

                        // With a non-blank residence other than "MEX", NumRegIdTrib is written
                        // whether or not it has a value. A blank or "MEX" residence falls to the
                        // else branch, which compares the sender's RFC with the issuer's.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.ResidenciaFiscal) && ubicacion.Origen.ResidenciaFiscal != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                        }
                        else
                        {
                            if (ubicacion.Origen.RFCRemitente != comprobante.Emisor.Rfc)
                            {
                                CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                            } else
                            {
                                // When the sender's RFC equals the issuer's Rfc, the tax ID is
                                // written only if it is non-blank, so a blank value adds no
                                // attribute.
                                if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                                {
                                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Origen.NumRegIdTrib);
                                }
                            }
                        }

                        // ResidenciaFiscal is tied to the tax ID rather than to its own value. It
                        // is written only when NumRegIdTrib is non-blank, and it always follows
                        // NumRegIdTrib.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Origen.ResidenciaFiscal);
                        }

                        // NumEstacion belongs to station-based modes. It is written for rail,
                        // maritime or air transport, and a road-only waybill omits it.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.Origen.NumEstacion);
                        }

                        // The station name depends on the station number. NombreEstacion is
                        // written only when NumEstacion is non-blank, even if a name is stored.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Origen.NumEstacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.Origen.NombreEstacion);
                        }

                        // NavegacionTrafico is written only when maritime transport exists. Its
                        // value is the enum member name.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.Origen.NavegacionTrafico.ToString());
                        }

                        // FechaHoraSalida is written for every Origen. It is passed as stored,
                        // with no date formatting done here.
                        CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalida", ubicacion.Origen.FechaHoraSalida);

                        // Closes Origen before Destino is opened, so the two are siblings inside
                        // the same Ubicacion.
                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // The Destino element follows the same pattern as Origen, with recipient
                    // fields in place of sender fields. Its tax-ID rule is narrower, as described
                    // below.
                    if (ubicacion.Destino != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Destino");
                        // IDDestino uses the same test as IDOrigen: it is written when any goods
                        // item has CantidadTransporta entries.
                        if (Array.Exists(comprobante.Complemento.CartaPorte.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length > 0))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "IDDestino", ubicacion.Destino.IDDestino);
                        }

                        // RFCDestinatario is written for a blank or "MEX" residence. A foreign
                        // residence omits it.
                        if (string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) || ubicacion.Destino.ResidenciaFiscal == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCDestinatario", ubicacion.Destino.RFCDestinatario);
                        }

                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NombreDestinatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreDestinatario", ubicacion.Destino.NombreDestinatario);
                        }

                        // NumRegIdTrib is written only for a non-blank residence other than "MEX".
                        // Unlike Origen, a domestic destination never writes it, and the issuer's
                        // RFC is not consulted.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.ResidenciaFiscal) && ubicacion.Destino.ResidenciaFiscal != "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", ubicacion.Destino.NumRegIdTrib);
                        }

                        // ResidenciaFiscal again follows the presence of NumRegIdTrib and comes
                        // right after it.
                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NumRegIdTrib))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", ubicacion.Destino.ResidenciaFiscal);
                        }

                        // The station number is gated the same way as at the origin, on rail,
                        // maritime or air transport.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", ubicacion.Destino.NumEstacion);
                        }

                        if (!string.IsNullOrWhiteSpace(ubicacion.Destino.NumEstacion))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", ubicacion.Destino.NombreEstacion);
                        }

                        // NavegacionTrafico is written for maritime transport only. Its value is
                        // the enum member name.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", ubicacion.Destino.NavegacionTrafico.ToString());
                        }

                        // FechaHoraProgLlegada is written for every Destino, as stored.
                        CfdiWriteAttribute(generar_cadena, writer, "FechaHoraProgLlegada", ubicacion.Destino.FechaHoraProgLlegada);

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Domicilio is written by default. It is skipped only when the location's
                    // TipoEstacion is "02" and rail transport exists. In every other case
                    // ubicacion.Domicilio is read without a null check, so each location reaching
                    // this block needs an address.
                    bool boolDomicilio = true;
                    if (ubicacion.TipoEstacion == "02"  && comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        boolDomicilio = false;
                    }

                    if (boolDomicilio)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Domicilio");

                        // Calle, Estado, Pais and CodigoPostal are written unconditionally. The
                        // optional parts (street numbers, Colonia, Localidad, Referencia,
                        // Municipio) are written only when non-blank, and they keep their fixed
                        // position between Calle and Estado.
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

                    // Closes this Ubicacion.
                    CfdiWriteEndElement(generar_cadena, writer);
                }

                // Closes Ubicaciones after the last location has been written.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // Mercancias is always opened, even when Ubicaciones was absent. Its goods items and
            // transport-mode elements stay inside it until the matching end call that comes after
            // the rail block.
            CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancias");

            // PesoBrutoTotal and UnidadPeso are written together, only for rail or air transport.
            // Road-only and maritime-only waybills omit both.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoBrutoTotal.ToString(formato).Replace(",", ""));
                CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte.Mercancias.UnidadPeso);
            }

            // PesoNetoTotal is written for maritime or rail transport. The two weight rules
            // overlap, so a rail waybill carries all three weight attributes.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
            {
                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte.Mercancias.PesoNetoTotal.ToString(formato).Replace(",", ""));
            }

            // The item count is written with plain ToString, with no decimal format and no comma
            // stripping.
            CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte.Mercancias.NumTotalMercancias.ToString());

            // CargoPorTasacion is written only for air transport and only when it is positive. A
            // zero or negative charge is left out.
            if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
            {
                if (comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte.Mercancias.CargoPorTasacion.ToString(formato).Replace(",",""));
                }
            }

            // A null or empty item list produces no Mercancia elements. Mercancias still receives
            // its attributes and any transport-mode elements.
            if (comprobante.Complemento.CartaPorte.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 0)
            {
                foreach(var mercancia in comprobante.Complemento.CartaPorte.Mercancias.Mercancia)
                {
                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Mercancia");
                    // BienesTransp is written first and unconditionally, even when it is blank.
                    CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);

                    // ClaveSTCC is written only for rail transport and only when non-blank.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario != null)
                    {
                        if (!string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                        }
                    }

                    // For a voucher whose TipoDeComprobante is "T" and whose item has a blank
                    // BienesTransp, Descripcion, Cantidad and ClaveUnidad are skipped. In every
                    // other case all three are written.
                    bool boolGravar = true;

                    if (comprobante.TipoDeComprobante == "T" && string.IsNullOrWhiteSpace(mercancia.BienesTransp))
                    {
                        boolGravar = false;
                    }

                    if (boolGravar)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                        // Cantidad uses the shared decimal format with commas removed. For
                        // example, 1500 with 3 decimals becomes "1500.000".
                        CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(formato).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);
                    }

                    // The free-text unit is optional and is written only when non-blank.
                    if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                    }

                    // Dimensiones is written only for air transport and only when non-blank.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null)
                    {
                        if (!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                        }
                    }

                    // MaterialPeligroso is written when its Specified flag is set, or when the
                    // value is Sí even without the flag. The value written is the enum member
                    // name.
                    if (mercancia.MaterialPeligrosoSpecified || mercancia.MaterialPeligroso == Entities.Complementos.CartaPorte.CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                    }

                    // For hazardous goods, CveMaterialPeligroso is always written. Embalaje is
                    // written only when that key is non-blank, and DescripEmbalaje only when it is
                    // non-blank too.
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

                    
                    // PesoEnKg is written for every item, formatted even when it is zero.
                    CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(formato).Replace(",", ""));

                    // For air transport ValorMercancia is always written, even when it is 0.
                    // Otherwise it is written only when positive. Example: a road item valued 0
                    // gets no attribute, while an air item valued 0 with 2 decimals gets "0.00".
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null || mercancia.ValorMercancia > 0)
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(formato).Replace(",",""));
                    }

                    // Moneda follows the same pattern: it is written always for air transport,
                    // otherwise only when non-blank.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(mercancia.Moneda))
                    {
                        CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                    }

                    // The tariff fraction follows the same TranspInternac rule as the header's
                    // entry/exit attributes. UUIDComercioExt is added only for goods leaving
                    // (Salida) and only when it has a value.
                    if (comprobante.Complemento.CartaPorte.TranspInternac != Entities.Complementos.CartaPorte.CartaPorteTranspInternac.No)
                    {
                        // Inside the international branch, FraccionArancelaria is written with no
                        // blank check.
                        CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);

                        if (comprobante.Complemento.CartaPorte.EntradaSalidaMerc == Entities.Complementos.CartaPorte.CartaPorteEntradaSalidaMerc.Salida && !string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                        }
                    }

                    // CantidadTransporta children are written only when the item has entries and
                    // more than one location has a Destino. Example: one origin and one
                    // destination give a FindAll length of 1, so no children are written even
                    // though entries exist.
                    if (mercancia.CantidadTransporta != null && mercancia.CantidadTransporta.Length > 0)
                    {
                        if (Array.FindAll(comprobante.Complemento.CartaPorte.Ubicaciones, x => x.Destino != null).Length > 1)
                        {
                            foreach (var cantidadTransporta in mercancia.CantidadTransporta)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:CantidadTransporta");
                                CfdiWriteAttribute(generar_cadena, writer, "Cantidad", cantidadTransporta.Cantidad.ToString(formato).Replace(",", ""));
                                CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", cantidadTransporta.IDOrigen);
                                CfdiWriteAttribute(generar_cadena, writer, "IDDestino", cantidadTransporta.IDDestino);
                                // CvesTransporte is added only when the voucher has more than one
                                // goods item and CantidadTransporte for this voucher returns more
                                // than 1.
                                if(comprobante.Complemento.CartaPorte.Mercancias.Mercancia.Length > 1 && CantidadTransporte(comprobante) > 1)
                                    CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", cantidadTransporta.CvesTransporte);
                                CfdiWriteEndElement(generar_cadena, writer);
                            }                            
                        }
                    }

                    // DetalleMercancia is written for every item when maritime transport exists.
                    // It is read without a null check, so each item then needs one. The three
                    // weights are always formatted.
                    if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DetalleMercancia");

                        CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", mercancia.DetalleMercancia.UnidadPeso);
                        CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(formato).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(formato).Replace(",", ""));
                        CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(formato).Replace(",", ""));

                        // The piece count is written only when positive. It is written as a plain
                        // integer, with no decimal format.
                        if (mercancia.DetalleMercancia.NumPiezas > 0)
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString());
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // Closes this Mercancia. The transport-mode elements that follow are siblings
                    // of the items inside Mercancias.
                    CfdiWriteEndElement(generar_cadena, writer);
                }
            }

            // The road block writes permit and insurance attributes unconditionally, then a single
            // IdentificacionVehicular child, then Remolques when present.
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
                // The model year is written with plain ToString, with no decimal format.
                CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.IdentificacionVehicular.AnioModeloVM.ToString());
                CfdiWriteEndElement(generar_cadena, writer);

                // The Remolques wrapper is written only when there is at least one trailer. Each
                // trailer becomes one Remolque carrying SubTipoRem and Placa.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques != null && comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal.Remolques.Length > 0)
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

                // Closes AutotransporteFederal.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // For maritime transport, permit, insurance, NombreEmbarc, LineaNaviera, NumViaje and
            // NumConocEmbarc are written only when non-blank. TipoEmbarcacion, Matricula,
            // NumeroOMI, NacionalidadEmbarc, TipoCarga, NumCertITC and the agent fields are
            // written unconditionally.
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
                // The vessel year is written only when positive, as a plain integer.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }


                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc);
                }

                CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                // UnidadesDeArqBruto is always written with the shared decimal format, including
                // when it is zero.
                CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(formato).Replace(",",""));
                CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.TipoCarga);
                CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.NumCertITC);

                // Eslora, Manga and Calado are each written only when positive. A zero value means
                // the attribute is left out.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Eslora.ToString(formato).Replace(",",""));
                }

                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Manga.ToString(formato).Replace(",",""));
                }

                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Calado.ToString(formato).Replace(",",""));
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


                // Containers are written as repeated Contenedor children directly inside
                // TransporteMaritimo, with no wrapper element. NumPrecinto is added only when
                // non-blank.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor.Length > 0)
                {
                    foreach (var contenedor in comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo.Contenedor)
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

            // For air transport, PermSCT, NumPermisoSCT, MatriculaAeronave, NumeroGuia and
            // CodigoTransportista are always written. The other fields are optional or depend on
            // whether an RFC is present.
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

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista);
                }

                CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.CodigoTransportista);

                // A blank RFCTransportista switches to the foreign pair: NumRegIdTribTranspor and
                // ResidenciaFiscalTranspor are both written, with no blank check. A non-blank RFC
                // omits both.
                if (string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribTranspor", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumRegIdTribTranspor);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalTranspor", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalTranspor);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreTransportista))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreTransportista", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreTransportista);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador);
                }

                // The shipper follows the same rule as the carrier. A blank RFCEmbarcador writes
                // NumRegIdTribEmbarc and ResidenciaFiscalEmbarc instead.
                if (string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreEmbarcador))
                {
                    CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte.Mercancias.TransporteAereo.NombreEmbarcador);
                }

                // Closes TransporteAereo.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // For rail transport, TipoDeServicio is always written. Insurance fields are written
            // only when non-blank.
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

                // Concesionario is omitted when it equals the issuer's Rfc, and written otherwise,
                // even when blank.
                if (comprobante.Emisor.Rfc != comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario)
                {
                    CfdiWriteAttribute(generar_cadena, writer, "Concesionario", comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Concesionario);
                }

                // Each track-rights entry becomes its own DerechosDePaso element directly under
                // TransporteFerroviario, with no wrapper. KilometrajePagado uses the shared
                // decimal format.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    foreach (var derechosDePaso in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:DerechosDePaso");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", derechosDePaso.TipoDerechoDePaso);
                        CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", derechosDePaso.KilometrajePagado.ToString(formato).Replace(",",""));
                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Each Carro writes four attributes unconditionally, with ToneladasNetasCarro
                // formatted as a decimal. Its Contenedor children are nested inside the car, not
                // inside the rail element.
                if (comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (var carro in comprobante.Complemento.CartaPorte.Mercancias.TransporteFerroviario.Carro)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Carro");
                        CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", carro.TipoCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", carro.MatriculaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", carro.GuiaCarro);
                        CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", carro.ToneladasNetasCarro.ToString(formato).Replace(",",""));

                        if (carro.Contenedor != null && carro.Contenedor.Length > 0)
                        {
                            foreach(var contenedor in carro.Contenedor)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Contenedor");
                                CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", contenedor.TipoContenedor);
                                CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", contenedor.PesoContenedorVacio.ToString(formato).Replace(",",""));
                                CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", contenedor.PesoNetoMercancia.ToString(formato).Replace(",",""));
                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }

                        CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Closes TransporteFerroviario.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // Closes Mercancias. This end call must come after all four transport blocks, because
            // they are children of Mercancias, while FiguraTransporte is written as its sibling.
            CfdiWriteEndElement(generar_cadena, writer);

            // FiguraTransporte is optional. When present, CveTransporte is always written,
            // followed by Operadores (road only), then Propietario, Arrendatario and Notificado
            // lists.
            if (comprobante.Complemento.CartaPorte.FiguraTransporte != null)
            {
                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:FiguraTransporte");

                CfdiWriteAttribute(generar_cadena, writer, "CveTransporte", comprobante.Complemento.CartaPorte.FiguraTransporte.CveTransporte);

                // Operators are written only when road transport exists. For other modes, any
                // Operadores data in the model is ignored.
                if (comprobante.Complemento.CartaPorte.Mercancias.AutotransporteFederal != null)
                {
                    if (comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores != null && comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores.Length > 0)
                    {
                        // Operadores is an array of arrays. Each non-empty inner array becomes one
                        // Operadores wrapper holding an Operador per entry, and empty inner arrays
                        // are skipped. Example: groups of 2, 0 and 1 operators yield two wrappers,
                        // holding 2 and 1 Operador elements.
                        foreach (var operadores in comprobante.Complemento.CartaPorte.FiguraTransporte.Operadores)
                        {
                            if (operadores.Length > 0)
                            {
                                CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operadores");
                                foreach (var operador in operadores)
                                {
                                    CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Operador");

                                    if (operador.ResidenciaFiscalOperador != "MEX")
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "RFCOperador", operador.RFCOperador);
                                    }

                                    CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", operador.NumLicencia);

                                    if (!string.IsNullOrWhiteSpace(operador.NombreOperador))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "NombreOperador", operador.NombreOperador);
                                    }

                                    // A blank RFCOperador writes NumRegIdTribOperador, with no
                                    // blank check. ResidenciaFiscalOperador additionally needs
                                    // that tax ID to be non-blank.
                                    if (string.IsNullOrWhiteSpace(operador.RFCOperador))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribOperador", operador.NumRegIdTribOperador);
                                    }

                                    if (string.IsNullOrWhiteSpace(operador.RFCOperador) && !string.IsNullOrWhiteSpace(operador.NumRegIdTribOperador))
                                    {
                                        CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalOperador", operador.ResidenciaFiscalOperador);
                                    }

                                    // Unlike a location, an operator's address is optional. It
                                    // uses the same attribute order and blank checks as the
                                    // location Domicilio.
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

                                    // Closes this Operador. The wrapper for its group is closed
                                    // after the inner loop ends.
                                    CfdiWriteEndElement(generar_cadena, writer);
                                }

                                CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                }

                // Each owner becomes a Propietario element directly under FiguraTransporte, with
                // no wrapper, in the order of the array.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario != null && comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario.Length > 0)
                {
                    foreach (var propietario in comprobante.Complemento.CartaPorte.FiguraTransporte.Propietario)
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

                        // With a blank RFCPropietario, the owner's foreign tax ID is written. Its
                        // residence is added only when that ID is non-blank.
                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribPropietario", propietario.NumRegIdTribPropietario);
                        }

                        if (string.IsNullOrWhiteSpace(propietario.RFCPropietario) && !string.IsNullOrWhiteSpace(propietario.NumRegIdTribPropietario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalPropietario", propietario.ResidenciaFiscalPropietario);
                        }

                        // The owner's optional address uses the same field order and blank checks
                        // as the other Domicilio blocks.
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

                // Each lessee becomes an Arrendatario element directly under FiguraTransporte,
                // after all the owners.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario != null && comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario.Length > 0)
                {
                    foreach (var arrendatario in comprobante.Complemento.CartaPorte.FiguraTransporte.Arrendatario)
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

                        // The lessee follows the owner's rule: a blank RFCArrendatario writes
                        // NumRegIdTribArrendatario, and the residence follows only when that ID is
                        // non-blank.
                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribArrendatario", arrendatario.NumRegIdTribArrendatario);
                        }

                        if (string.IsNullOrWhiteSpace(arrendatario.RFCArrendatario) && !string.IsNullOrWhiteSpace(arrendatario.NumRegIdTribArrendatario))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalArrendatario", arrendatario.ResidenciaFiscalArrendatario);
                        }

                        // The lessee's address is optional, with the same layout as the other
                        // Domicilio blocks.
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

                // Each notified party becomes a Notificado element, written after the lessees.
                if (comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado != null && comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado.Length > 0)
                {
                    foreach (var notificado in comprobante.Complemento.CartaPorte.FiguraTransporte.Notificado)
                    {
                        CfdiWriteStartElement(generar_cadena, writer, "cartaporte:Notificado");

                        // RFCNotificado is written only for maritime transport and a residence of
                        // exactly "MEX". Any other mode or residence omits it.
                        if (comprobante.Complemento.CartaPorte.Mercancias.TransporteMaritimo != null && notificado.ResidenciaFiscalNotificado == "MEX")
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "RFCNotificado", notificado.RFCNotificado);
                        }

                        if (!string.IsNullOrWhiteSpace(notificado.NombreNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NombreNotificado", notificado.NombreNotificado);
                        }

                        // A blank RFCNotificado writes NumRegIdTribNotificado.
                        // ResidenciaFiscalNotificado additionally needs that ID to be non-blank.
                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribNotificado", notificado.NumRegIdTribNotificado);
                        }

                        if (string.IsNullOrWhiteSpace(notificado.RFCNotificado) && !string.IsNullOrWhiteSpace(notificado.NumRegIdTribNotificado))
                        {
                            CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalNotificado", notificado.ResidenciaFiscalNotificado);
                        }
                        
                        // The notified party's address is optional, with the same field order as
                        // the other Domicilio blocks.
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

                // Closes FiguraTransporte after the last Notificado.
                CfdiWriteEndElement(generar_cadena, writer);
            }

            // Closes the root complement element opened at the start of the method, balancing
            // every start call made along the way.
            CfdiWriteEndElement(generar_cadena, writer);
        }
    }
}
