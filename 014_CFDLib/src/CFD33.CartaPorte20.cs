/*
 * Writes a Comprobante's Carta Porte 2.0 supplement as nested XML elements, as one method of the
 * partial CFD33 class. It reads everything from comprobante.Complemento.CartaPorte20. It emits
 * each element and attribute through the CfdiWriteStartElement, CfdiWriteAttribute and
 * CfdiWriteEndElement helpers, passing generar_cadena and writer through unchanged on every call.
 * The output order is fixed: the root attributes, then Ubicaciones, then Mercancias with its goods
 * and one block per transport mode present, then FiguraTransporte. Whether an optional attribute
 * or element appears depends on which transport sections are non-null, on TranspInternac, and on
 * blank or zero checks of the individual values. Decimal values share one number format, whose
 * group commas are stripped before writing.
 */
namespace CFDLib
{
    using CFDLib.Entities;
    using CFDLib.Entities.Cfd33;
    using CFDLib.Entities.Complementos.CartaPorte20;
    using System;
    using System.Xml;

    public partial class CFD33
    {
        /// <summary>
        /// Emits the supplement with no return value. CantidadDecimales fixes how many decimals
        /// each formatted number carries. The writes must follow this exact sequence, because
        /// attributes and child elements are emitted in call order and every start call is paired
        /// with one end call in the same branch.
        /// </summary>
        public void CartaPorte20(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, short CantidadDecimales,ConfiguracionEntity configuracion)
        {
            // The supplement is written only when the invoice carries a Complemento with a
            // CartaPorte20. Otherwise the method returns before writing anything, so no partial
            // element is opened.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte20 == null)
                return;
            // Builds the standard numeric format string shared by all decimal values below. For
            // example, CantidadDecimales 2 gives "N2". Under a culture that uses comma grouping,
            // 1234.5 then formats as "1,234.50", and the Replace(",", "") calls turn it into
            // "1234.50".
            string decimales = string.Format("N{0}", CantidadDecimales);
            // Opens the root element. It stays open until the final end call of the method, so
            // Ubicaciones, Mercancias and FiguraTransporte are all nested inside it.
            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CartaPorte");
            // Version is written exactly as stored on the object, with no check or default.
            this.CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte20.Version);            
            // The enum is written by its member name, such as Sí or No. The same value also
            // decides the international attributes, the TipoEstacion rule and the per-good customs
            // attributes further down.
            this.CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte20.TranspInternac.ToString());
            // The entry/exit attributes appear only for international transport. With No, they are
            // left out even when the properties hold values.
            if (comprobante.Complemento.CartaPorte20.TranspInternac == CartaPorteTranspInternac.Sí)
            {
                // Written as the enum member name. The same property later decides whether
                // UUIDComercioExt can be written for each good.
                this.CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte20.EntradaSalidaMerc.ToString());
                this.CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte20.ViaEntradaSalida);
                this.CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte20.PaisOrigenDestino);
            }
            // TotalDistRec is written only when road or rail transport is present. With only
            // maritime or air sections, it is omitted regardless of its value.
            if(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                this.CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte20.TotalDistRec
                .ToString(decimales).Replace(",", ""));
            // The Ubicaciones wrapper is written only for a non-empty array. When the array is
            // null or empty, no wrapper appears, but the Mercancias element is still written after
            // it.
            if (comprobante.Complemento.CartaPorte20.Ubicaciones != null && comprobante.Complemento.CartaPorte20.Ubicaciones.Length > 0)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicaciones");
                // Each location becomes one Ubicacion element, in array order.
                foreach (var item in comprobante.Complemento.CartaPorte20.Ubicaciones)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Ubicacion");
                    // Written as the enum member name, for example Origen or Destino.
                    this.CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", item.TipoUbicacion.ToString()); 
                    // This test scans all goods, not just goods tied to this location, so it gives
                    // the same answer for every location. If any good has a non-empty
                    // CantidadTransporta, every Ubicacion carries IDUbicacion. Otherwise none
                    // does.
                    if(Array.Exists(comprobante.Complemento.CartaPorte20.Mercancias.Mercancia, x=>x.CantidadTransporta!=null && x.CantidadTransporta.Length>0))
                        this.CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", item.IDUbicacion); 
                    // The RFC is written unconditionally, while the name after it is skipped when
                    // blank.
                    this.CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", item.RFCRemitenteDestinatario);
                    if(!string.IsNullOrWhiteSpace(item.NombreRemitenteDestinatario))
                        this.CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", item.NombreRemitenteDestinatario);
                    // The RFC is trimmed and upper-cased before comparing with the fixed value.
                    // For example, " xexx010101000 " matches. On a match, NumRegIdTrib and
                    // ResidenciaFiscal are both written, even if they are blank.
                    if (!string.IsNullOrWhiteSpace(item.RFCRemitenteDestinatario) && item.RFCRemitenteDestinatario.Trim().ToUpper()=="XEXX010101000")
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", item.NumRegIdTrib);
                        this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", item.ResidenciaFiscal);
                    }
                    
                    // NumEstacion is written only when rail, maritime or air transport is present.
                    // With road transport alone, it is never written.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", item.NumEstacion);
                    // NombreEstacion depends only on this location's own NumEstacion being
                    // non-blank. It does not depend on the transport-mode test used for
                    // NumEstacion just above.
                    if (!string.IsNullOrWhiteSpace(item.NumEstacion))
                        this.CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", item.NombreEstacion);
                    // NavegacionTrafico appears only when a maritime section exists, and is
                    // written as the enum member name.
                    if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo!=null)
                        this.CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", item.NavegacionTrafico.ToString());
                    // The date-time is a string property written as stored, with no formatting
                    // here.
                    this.CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", item.FechaHoraSalidaLlegada);
                    // Collects the TipoEstacion decision from two different rules, one for
                    // domestic and one for international transport.
                    var incluir_tipo_estacion = false;
                    // For domestic transport (No), TipoEstacion depends only on rail, maritime or
                    // air being present. For international transport, it depends only on this
                    // location's Domicilio having Pais equal to "MEX". For example, a foreign
                    // address on an international road trip gives false, while the same trip with
                    // a "MEX" address gives true.
                    if(comprobante.Complemento.CartaPorte20.TranspInternac== CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
                            incluir_tipo_estacion = true;
                    }
                    else if (item.Domicilio != null && item.Domicilio.Pais=="MEX")
                        incluir_tipo_estacion = true;
                    // The stored TipoEstacion is written as is whenever the rule above chose true.
                    if (incluir_tipo_estacion)
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", item.TipoEstacion);
                    // DistanciaRecorrida is written only on Destino locations, and only when road
                    // or rail transport is present. Origen locations never carry it.
                    if (item.TipoUbicacion == CartaPorteUbicacionTipoUbicacion.Destino)
                    {
                        if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)                            
                            this.CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", item.DistanciaRecorrida
                    .ToString(decimales).Replace(",", ""));
                    }
                    bool incluir_domicilio = true;
                    // A Ubicacion with TipoEstacion "02" omits its Domicilio only when rail
                    // transport is present. With any other combination the Domicilio element is
                    // written whenever item.Domicilio is present.
                    if (item.TipoEstacion == "02" && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
                        incluir_domicilio = false;
                    // A location with no Domicilio object writes no Domicilio element, even when
                    // the flag stays true.
                    if (incluir_domicilio && item.Domicilio != null)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
                        // Optional address parts are skipped when null or whitespace. The
                        // attributes come out in call order, so reordering these checks changes
                        // the serialized output.
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        // Estado, Pais and CodigoPostal carry no blank check and are written
                        // whenever the Domicilio element is written.
                        this.CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        this.CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);
                        // Closes Domicilio before the enclosing Ubicacion, so the address stays
                        // nested inside its location.
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes this Ubicacion, so the next location opens as a sibling.
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes the Ubicaciones wrapper after the last location.
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // Mercancias is written whenever the supplement is written. It stays open through the
            // goods loop and all four transport-mode blocks, which end up nested inside it.
            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancias");
            // PesoBrutoTotal is written on every Mercancias element, using the shared format with
            // commas stripped.
            this.CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoBrutoTotal.ToString(decimales).Replace(",", ""));
            this.CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte20.Mercancias.UnidadPeso);
            // PesoNetoTotal appears only when maritime or rail transport is present.
            if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo!=null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario!=null)
                this.CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte20.Mercancias.PesoNetoTotal.ToString(decimales).Replace(",", ""));
            // The total is taken from the stored property rather than counted from the Mercancia
            // array, so it is written exactly as held.
            this.CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte20.Mercancias.NumTotalMercancias.ToString());
            // CargoPorTasacion needs both an air section and a positive value. Zero or a negative
            // value is treated as absent.
            if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo!=null && comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion>0)
                this.CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte20.Mercancias.CargoPorTasacion.ToString(decimales).Replace(",", ""));

            // Goods are written as direct Mercancia children of Mercancias, with no wrapper
            // element. Null or empty arrays emit nothing here.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length > 0)
            {
                foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.Mercancia)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Mercancia");
                    // BienesTransp is written unconditionally for each good.
                    this.CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", item.BienesTransp);
                    // ClaveSTCC needs both a rail section and a non-blank value.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null && !string.IsNullOrWhiteSpace(item.ClaveSTCC))
                        this.CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", item.ClaveSTCC);
                    this.CfdiWriteAttribute(generar_cadena, writer, "Descripcion", item.Descripcion);
                    // Cantidad uses the shared format. For example, 10 with two decimals becomes
                    // "10.00".
                    this.CfdiWriteAttribute(generar_cadena, writer, "Cantidad", item.Cantidad.ToString(decimales).Replace(",", ""));
                    this.CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", item.ClaveUnidad);
                    // Unidad is optional and skipped when blank, unlike ClaveUnidad just above.
                    if (!string.IsNullOrWhiteSpace(item.Unidad))
                        this.CfdiWriteAttribute(generar_cadena, writer, "Unidad", item.Unidad);
                    // Dimensiones is written only when it is non-blank and road or air transport
                    // is present. With maritime or rail alone, it is dropped.
                    if (!string.IsNullOrWhiteSpace(item.Dimensiones))
                    {
                        if(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte!=null || comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo!=null)
                            this.CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", item.Dimensiones);
                    }
                    // The attribute appears when its Specified flag is set or its value is Sí. A
                    // value of No without the flag is omitted, while No with the flag is written
                    // as "No".
                    if (item.MaterialPeligrosoSpecified || item.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                        this.CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", item.MaterialPeligroso.ToString());
                    // The hazardous-material details follow only for Sí.
                    if (item.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        // CveMaterialPeligroso is written even when blank. Embalaje and
                        // DescripEmbalaje additionally require a non-blank key.
                        this.CfdiWriteAttribute(generar_cadena, writer, "CveMaterialPeligroso", item.CveMaterialPeligroso);
                        if (!string.IsNullOrWhiteSpace(item.CveMaterialPeligroso))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Embalaje", item.Embalaje);
                            if(!string.IsNullOrWhiteSpace(item.DescripEmbalaje))
                                this.CfdiWriteAttribute(generar_cadena, writer, "DescripEmbalaje", item.DescripEmbalaje);
                        }
                    }
                    // PesoEnKg is written for every good, with no zero check.
                    this.CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", item.PesoEnKg.ToString(decimales).Replace(",", ""));
                    // With an air section, ValorMercancia is written even when zero. Otherwise it
                    // needs a positive value. For example, 0 on a road trip is omitted, and 1500
                    // is written as "1500.00" with two decimals.
                    if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo!=null || item.ValorMercancia>0)
                        this.CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", item.ValorMercancia.ToString(decimales).Replace(",", ""));
                    // Moneda follows the same rule as ValorMercancia: it is forced for air
                    // transport, and otherwise written only when non-blank.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(item.Moneda))
                        this.CfdiWriteAttribute(generar_cadena, writer, "Moneda", item.Moneda);
                    // For international transport, FraccionArancelaria is written for every good,
                    // even if it is blank.
                    if (comprobante.Complemento.CartaPorte20.TranspInternac == CartaPorteTranspInternac.Sí)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", item.FraccionArancelaria);
                        // UUIDComercioExt requires international transport, Salida as the
                        // direction, and a non-blank value, all three together.
                        if (comprobante.Complemento.CartaPorte20.EntradaSalidaMerc == CartaPorteEntradaSalidaMerc.Salida && !string.IsNullOrWhiteSpace(item.UUIDComercioExt))
                            this.CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", item.UUIDComercioExt);
                    }
                    // Unlike the identification guides below, customs entries are grouped under
                    // one Pedimentos wrapper, with one Pedimento child per entry.
                    if (item.Pedimentos != null && item.Pedimentos.Length > 0)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimentos");
                        foreach (var itemp in item.Pedimentos)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Pedimento");
                            this.CfdiWriteAttribute(generar_cadena, writer, "Pedimento", itemp.Pedimento);
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Each guide's three attributes are written onto its own
                    // GuiasIdentificacion element, one element per guide.
                    if (item.GuiasIdentificacion != null && item.GuiasIdentificacion.Length > 0)
                    {
                        foreach (var itemp in item.GuiasIdentificacion)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:GuiasIdentificacion");
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", itemp.NumeroGuiaIdentificacion);
                            this.CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", itemp.DescripGuiaIdentificacion);
                            // This weight uses the plain ToString rather than the shared decimal
                            // format, so its decimals and separator are not normalized the way the
                            // other numbers are.
                            this.CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", itemp.PesoGuiaIdentificacion.ToString());
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    // Quantity breakdowns are written only when this good has entries and more
                    // than one location is a Destino. For example, two Destino locations emit one
                    // CantidadTransporta per entry, while a single Destino emits none even though
                    // entries exist.
                    if (item.CantidadTransporta != null && item.CantidadTransporta.Length>0)
                    {
                        if (Array.FindAll(comprobante.Complemento.CartaPorte20.Ubicaciones, x => x.TipoUbicacion == CartaPorteUbicacionTipoUbicacion.Destino).Length > 1)
                        {
                            foreach (var itemct in item.CantidadTransporta)
                            {
                                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:CantidadTransporta");
                                this.CfdiWriteAttribute(generar_cadena, writer, "Cantidad", itemct.Cantidad.ToString(decimales).Replace(",", ""));
                                this.CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", itemct.IDOrigen);
                                this.CfdiWriteAttribute(generar_cadena, writer, "IDDestino", itemct.IDDestino);
                                // CvesTransporte is added only when there is more than one good
                                // and CantidadTransporte20 returns more than 1 for this invoice.
                                // Otherwise each entry carries just Cantidad, IDOrigen and
                                // IDDestino.
                                if(comprobante.Complemento.CartaPorte20.Mercancias.Mercancia.Length>1 && CantidadTransporte20(comprobante)>1)
                                    this.CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", itemct.CvesTransporte);
                                this.CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                    // With a maritime section, every good gets a DetalleMercancia element built
                    // from its DetalleMercancia object.
                    if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DetalleMercancia");
                        this.CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", item.DetalleMercancia.UnidadPesoMerc);
                        // Gross, net and tare weights are each written with the shared format,
                        // with no zero check.
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", item.DetalleMercancia.PesoBruto.ToString(decimales).Replace(",", ""));
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", item.DetalleMercancia.PesoNeto.ToString(decimales).Replace(",", ""));
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoTara", item.DetalleMercancia.PesoTara.ToString(decimales).Replace(",", ""));
                        // NumPiezas is treated as absent when zero or negative.
                        if (item.DetalleMercancia.NumPiezas > 0)
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", item.DetalleMercancia.NumPiezas.ToString());
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes this Mercancia, after all of its child elements.
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
            }
            // The road block is emitted inside Mercancias, before any maritime, air or rail block.
            if (comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Autotransporte");
                this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.PermSCT);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.NumPermisoSCT);
                // IdentificacionVehicular is written inside every Autotransporte element, with all
                // three of its attributes unconditional.
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:IdentificacionVehicular");
                this.CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);
                this.CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
                // The model year is written with plain ToString, not with the decimal format.
                this.CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());
                this.CfdiWriteEndElement(generar_cadena, writer);
                // Seguros is optional and written only when the object exists.
                if(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros!=null)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Seguros");
                    // The civil liability insurer and policy are written unconditionally. Each
                    // environmental and cargo value is checked for blanks on its own, so one can
                    // appear without its partner.
                    this.CfdiWriteAttribute(generar_cadena, writer, "AseguraRespCivil", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraRespCivil);
                    this.CfdiWriteAttribute(generar_cadena, writer, "PolizaRespCivil", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaRespCivil);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente))
                        this.CfdiWriteAttribute(generar_cadena, writer, "AseguraMedAmbiente", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente))
                        this.CfdiWriteAttribute(generar_cadena, writer, "PolizaMedAmbiente", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraCarga))
                        this.CfdiWriteAttribute(generar_cadena, writer, "AseguraCarga", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.AseguraCarga);
                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaCarga))
                        this.CfdiWriteAttribute(generar_cadena, writer, "PolizaCarga", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PolizaCarga);
                    // PrimaSeguro is treated as absent when zero or negative, and otherwise
                    // formatted with the shared decimal format.
                    if(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro>0)
                        this.CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(decimales).Replace(",", ""));
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
                // Trailers are grouped under one Remolques wrapper, and only when the array is
                // non-empty.
                if(comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques!=null && comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques.Length>0)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolques");
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.Autotransporte.Remolques)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Remolque");
                        this.CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", item.SubTipoRem);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Placa", item.Placa);
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
                // Closes Autotransporte after its vehicle, insurance and trailer children.
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // The maritime block follows the road block, still inside Mercancias.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteMaritimo");
                // Permit and insurance values are optional here and skipped when blank.
                if(!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.PermSCT))
                    this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.PermSCT);
                if(!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPermisoSCT))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPermisoSCT);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAseg))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAseg);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPolizaSeguro))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumPolizaSeguro);
                // TipoEmbarcacion, Matricula and NumeroOMI are written without any blank check.
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                this.CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Matricula);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumeroOMI);
                // The vessel year is treated as absent when zero or negative.
                if(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion>0)
                    this.CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreEmbarc);
                this.CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                // Gross tonnage units use the shared decimal format, with no zero check.
                this.CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(decimales).Replace(",", ""));
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.TipoCarga);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumCertITC", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumCertITC);
                // Eslora, Manga and Calado are each written only when positive, so zero means the
                // dimension is omitted.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora > 0)
                    this.CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Eslora.ToString(decimales).Replace(",", ""));
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga > 0)
                    this.CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Manga.ToString(decimales).Replace(",", ""));
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado > 0)
                    this.CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Calado.ToString(decimales).Replace(",", ""));
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.LineaNaviera))
                    this.CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.LineaNaviera);
                // The agent name and authorization number are written unconditionally. The voyage
                // and bill-of-lading numbers after them are optional.
                this.CfdiWriteAttribute(generar_cadena, writer, "NombreAgenteNaviero", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NombreAgenteNaviero);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumAutorizacionNaviero", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumAutorizacionNaviero);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumViaje))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumViaje", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumViaje);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumConocEmbarc))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumConocEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.NumConocEmbarc);
                // Maritime containers are written as direct Contenedor children of
                // TransporteMaritimo, with no wrapper element.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor!=null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor.Length>0)
                {
                    foreach(var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                        this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", item.MatriculaContenedor);
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", item.TipoContenedor);
                        if(!string.IsNullOrWhiteSpace(item.NumPrecinto))
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", item.NumPrecinto);
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                // Closes TransporteMaritimo after its containers.
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // The air block follows the maritime block inside Mercancias.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteAereo");
                // PermSCT and NumPermisoSCT are unconditional for air transport, unlike in the
                // maritime block, where both are optional.
                this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.PermSCT);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPermisoSCT);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave))
                    this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.MatriculaAeronave);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreAseg);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumPolizaSeguro);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumeroGuia);
                if(!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato))
                    this.CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.LugarContrato);
                this.CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.CodigoTransportista);
                if(!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador))
                    this.CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador);
                // Uses the same trimmed, upper-cased comparison as for locations. A match writes
                // the two Embarc attributes, even if they are blank.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador) && comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.RFCEmbarcador.Trim().ToUpper()=="XEXX010101000")
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreEmbarcador))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte20.Mercancias.TransporteAereo.NombreEmbarcador);
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // The rail block is the last child of Mercancias.
            if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TransporteFerroviario");
                // TipoDeServicio and TipoDeTrafico are written unconditionally, while insurer and
                // policy are skipped when blank.
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.TipoDeServicio);
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoDeTrafico", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.TipoDeTrafico);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NombreAseg))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NombreAseg);
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                // Each right-of-way entry becomes its own DerechosDePaso element directly under
                // TransporteFerroviario.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso!=null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso.Length>0)
                {
                    foreach(var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:DerechosDePaso");
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", item.TipoDerechoDePaso);
                        // KilometrajePagado uses the shared decimal format, with no zero check.
                        this.CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", item.KilometrajePagado.ToString(decimales).Replace(",", ""));
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                // Each railcar becomes a Carro element carrying its own nested containers.
                if (comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte20.Mercancias.TransporteFerroviario.Carro)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Carro");
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", item.TipoCarro);
                        this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", item.MatriculaCarro);
                        this.CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", item.GuiaCarro);
                        this.CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", item.ToneladasNetasCarro.ToString(decimales).Replace(",", ""));
                        // These rail containers carry TipoContenedor and two weights. This is a
                        // different attribute set from the maritime Contenedor, which carries
                        // MatriculaContenedor and NumPrecinto.
                        if(item.Contenedor!=null && item.Contenedor.Length>0)
                        {
                            foreach(var itemc in item.Contenedor)
                            {
                                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Contenedor");
                                this.CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", itemc.TipoContenedor);
                                this.CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", itemc.PesoContenedorVacio.ToString(decimales).Replace(",", ""));
                                this.CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", itemc.PesoNetoMercancia.ToString(decimales).Replace(",", ""));
                                this.CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                        // Closes Carro after its containers.
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }
                // Closes TransporteFerroviario after its rights of way and railcars.
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // Closes Mercancias, so FiguraTransporte becomes a sibling of Mercancias under the
            // root rather than a child.
            this.CfdiWriteEndElement(generar_cadena, writer);
            // The figures section is written only for a non-empty array, as one wrapper with one
            // TiposFigura element per figure.
            if(comprobante.Complemento.CartaPorte20.FiguraTransporte!=null && comprobante.Complemento.CartaPorte20.FiguraTransporte.Length>0)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:FiguraTransporte");
                foreach(var item in comprobante.Complemento.CartaPorte20.FiguraTransporte)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:TiposFigura");
                    // TipoFigura is written unconditionally. RFC, license and name are each
                    // skipped when blank.
                    this.CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", item.TipoFigura);
                    if (!string.IsNullOrWhiteSpace(item.RFCFigura))
                        this.CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", item.RFCFigura);
                    if (!string.IsNullOrWhiteSpace(item.NumLicencia))
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", item.NumLicencia);
                    if (!string.IsNullOrWhiteSpace(item.NombreFigura))
                        this.CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", item.NombreFigura);
                    // Uses the same trimmed, upper-cased RFC comparison as for locations, adding
                    // the figure's registration number and fiscal residence on a match.
                    if (!string.IsNullOrWhiteSpace(item.RFCFigura) && item.RFCFigura.Trim().ToUpper()== "XEXX010101000")
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", item.NumRegIdTribFigura);
                        this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", item.ResidenciaFiscalFigura);
                    }
                    // Each transport part becomes its own PartesTransporte element, with no
                    // wrapper.
                    if (item.PartesTransporte!=null && item.PartesTransporte.Length>0)
                    {
                        foreach(var itemp in item.PartesTransporte)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:PartesTransporte");
                            this.CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", itemp.ParteTransporte);
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }
                    // The figure's address uses the same attribute sequence and blank rules as a
                    // location's Domicilio. Here it is written whenever the object exists, with no
                    // station-type exception.
                    if (item.Domicilio != null)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte20:Domicilio");
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                            this.CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        this.CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // Closes this TiposFigura, after its parts and address.
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
                this.CfdiWriteEndElement(generar_cadena, writer);
            }
            // Closes the root CartaPorte element opened at the start, which completes the
            // supplement.
            this.CfdiWriteEndElement(generar_cadena, writer);
        }

    }
}
