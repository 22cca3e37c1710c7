/*
 * Writes the CartaPorte30 complement of a receipt as a tree of "cartaporte30:" elements. A single
 * method walks the entity graph from the top down: first the root attributes, then the Ubicaciones
 * list, then the Mercancias block with its goods and one nested block for each transport mode that
 * is set, and finally FiguraTransporte. Every element and attribute goes through the
 * CfdiWriteStartElement, CfdiWriteAttribute and CfdiWriteEndElement helpers with the same
 * generar_cadena flag and writer, so anything that flag changes happens inside those helpers.
 * Which optional attributes and children appear depends on which of Autotransporte,
 * TransporteMaritimo, TransporteAereo and TransporteFerroviario are non-null, on TranspInternac,
 * and on blank-string checks. Every start call is closed by an end call in the same branch, so
 * nesting stays balanced on each normal path.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.Complementos.CartaPorte30;
using System.Xml;

namespace CFDLib
{
    public partial class CFD40
    {
        /// <summary>
        /// Only comprobante, Complemento and CartaPorte30 are guarded. The body then reads
        /// configuracion and CartaPorte30.Mercancias with no null check, so callers must set both.
        /// Ubicaciones, the Mercancia array and each written location's Domicilio are also
        /// dereferenced without checks in some branches, as noted where that happens.
        /// </summary>
        public void CartaPorte30(bool generar_cadena, XmlTextWriter writer, Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            // Returns without writing anything when there is no receipt, no Complemento or no
            // CartaPorte30.
            if (comprobante == null || comprobante.Complemento == null || comprobante.Complemento.CartaPorte30 == null)
                return;

            // Builds a standard .NET "N" numeric format with the configured number of decimals.
            // "N" rounds to that many places and inserts group separators, which every use then
            // strips with Replace(",", ""). Example with CantidadDecimalesEnCFD = 2 and a culture
            // that groups with commas: 12345.678 becomes "12,345.68" and then "12345.68". With 0
            // decimals the same value becomes "12,346" and then "12346".
            string mascaraDeSalida = string.Format("N{0}", configuracion.CantidadDecimalesEnCFD);

            // Every CartaPorte attribute is written in this stretch, before the first child
            // element starts. An XmlTextWriter accepts attributes only while a start tag is still
            // open, so any new root attribute must go here, ahead of the Ubicaciones and
            // Mercancias elements.
            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:CartaPorte");
            this.CfdiWriteAttribute(generar_cadena, writer, "Version", comprobante.Complemento.CartaPorte30.Version);
            this.CfdiWriteAttribute(generar_cadena, writer, "IdCCP", comprobante.Complemento.CartaPorte30.IdCCP);
            // Calling ToString on an enum gives the member name, so the attribute text is the name
            // itself, such as "Sí" or "No". Renaming an enum member therefore changes the XML
            // output.
            this.CfdiWriteAttribute(generar_cadena, writer, "TranspInternac", comprobante.Complemento.CartaPorte30.TranspInternac.ToString());

            // The four customs attributes are written only for international transport. They are
            // written as they stand, blank or not, and EntradaSalidaMerc is again written as its
            // enum member name.
            if (comprobante.Complemento.CartaPorte30.TranspInternac == CartaPorteTranspInternac.Sí)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "RegimenAduanero", comprobante.Complemento.CartaPorte30.RegimenAduanero);
                this.CfdiWriteAttribute(generar_cadena, writer, "EntradaSalidaMerc", comprobante.Complemento.CartaPorte30.EntradaSalidaMerc.ToString());
                this.CfdiWriteAttribute(generar_cadena, writer, "ViaEntradaSalida", comprobante.Complemento.CartaPorte30.ViaEntradaSalida);
                this.CfdiWriteAttribute(generar_cadena, writer, "PaisOrigenDestino", comprobante.Complemento.CartaPorte30.PaisOrigenDestino);
            }

            // TotalDistRec is emitted only when a road or rail block is present, so a shipment
            // that is only by sea or only by air never carries it. The value goes through the
            // shared mask; with two decimals, 1520 becomes "1520.00".
            if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "TotalDistRec", comprobante.Complemento.CartaPorte30.TotalDistRec.ToString(mascaraDeSalida).Replace(",", ""));
            }

            // The entity holds a bool, but the attribute gets the literal "Sí". When the flag is
            // false, RegistroISTMO and both UbicacionPolo attributes are left out entirely rather
            // than written as "No".
            if (comprobante.Complemento.CartaPorte30.RegistroISTMO)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "RegistroISTMO", "Sí");
                this.CfdiWriteAttribute(generar_cadena, writer, "UbicacionPoloOrigen", comprobante.Complemento.CartaPorte30.UbicacionPoloOrigen);
                this.CfdiWriteAttribute(generar_cadena, writer, "UbicacionPoloDestino", comprobante.Complemento.CartaPorte30.UbicacionPoloDestino);
            }

            // The Ubicaciones wrapper is written only when the array has at least one entry. A
            // null or empty array produces no wrapper at all, not an empty one.
            if (comprobante.Complemento.CartaPorte30.Ubicaciones != null && comprobante.Complemento.CartaPorte30.Ubicaciones.Length > 0)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Ubicaciones");
                
                foreach (CartaPorteUbicacion item in comprobante.Complemento.CartaPorte30.Ubicaciones)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Ubicacion");
                    // TipoUbicacion is an enum written by member name. The Destino member is
                    // compared again further down to decide DistanciaRecorrida and whether
                    // CantidadTransporta is written.
                    this.CfdiWriteAttribute(generar_cadena, writer, "TipoUbicacion", item.TipoUbicacion.ToString());

                    

                    // This test looks at every goods item of the complement, not at the current
                    // location, so it gives the same answer on each pass: IDUbicacion appears on
                    // all locations or on none. Example: goods whose CantidadTransporta arrays
                    // have lengths 0 and 2 give true. Array.Exists throws ArgumentNullException on
                    // a null array, so writing any location requires Mercancias.Mercancia to be
                    // set; an empty array just gives false.
                    if (System.Array.Exists(comprobante.Complemento.CartaPorte30.Mercancias.Mercancia, x => x.CantidadTransporta != null && x.CantidadTransporta.Length != 0))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "IDUbicacion", item.IDUbicacion);
                    }

                    // RFCRemitenteDestinatario is written unconditionally, even when blank. How a
                    // null value is handled is up to CfdiWriteAttribute.
                    this.CfdiWriteAttribute(generar_cadena, writer, "RFCRemitenteDestinatario", item.RFCRemitenteDestinatario);

                    if (!string.IsNullOrWhiteSpace(item.NombreRemitenteDestinatario))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NombreRemitenteDestinatario", item.NombreRemitenteDestinatario);
                    }

                    // The RFC is trimmed and upper-cased before it is compared, so " xexx010101000
                    // " matches too. Only on a match are NumRegIdTrib and ResidenciaFiscal
                    // written, and they are written as they stand. The same comparison is repeated
                    // for RFCEmbarcador and RFCFigura.
                    if (!string.IsNullOrWhiteSpace(item.RFCRemitenteDestinatario) && item.RFCRemitenteDestinatario.Trim().ToUpper() == "XEXX010101000")
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTrib", item.NumRegIdTrib);
                        this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscal", item.ResidenciaFiscal);
                    }

                    // NumEstacion follows the transport mode and is written only when a rail, sea
                    // or air block exists. The NombreEstacion check that follows ignores the mode
                    // and looks only at whether NumEstacion holds text, so the two decisions are
                    // independent of each other.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null ||
                        comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null ||
                        comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumEstacion", item.NumEstacion);
                    }

                    if (!string.IsNullOrWhiteSpace(item.NumEstacion))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NombreEstacion", item.NombreEstacion);
                    }

                    // NavegacionTrafico is written by enum member name, and only when the maritime
                    // block exists.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NavegacionTrafico", item.NavegacionTrafico.ToString());
                    }

                    // FechaHoraSalidaLlegada is written for every location with no blank check,
                    // just as a string from the entity.
                    this.CfdiWriteAttribute(generar_cadena, writer, "FechaHoraSalidaLlegada", item.FechaHoraSalidaLlegada);

                    // The fact flag decides TipoEstacion. For domestic transport it becomes true
                    // only when a rail, sea or air block exists. The else branch belongs to the
                    // outer test, so it applies only to international transport and then requires
                    // a Domicilio whose Pais is exactly "MEX", compared case-sensitively and
                    // without trimming. Traces: No with road only gives false; Sí with Pais "MEX"
                    // gives true, even for road; Sí with Pais "USA" gives false.
                    bool fact = false;
                    if (comprobante.Complemento.CartaPorte30.TranspInternac == CartaPorteTranspInternac.No)
                    {
                        if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null ||
                        comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null ||
                        comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
                        {
                            fact = true;
                        }
                    }
                    else if (item.Domicilio != null && item.Domicilio.Pais == "MEX")
                    {
                        fact = true;
                    }

                    if (fact)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoEstacion", item.TipoEstacion);
                    }

                    // DistanciaRecorrida is written only on Destino locations, and only when a
                    // road or rail block exists. Origen and intermediate locations never carry it.
                    // With two decimals, 150.5 is written as "150.50".
                    if (item.TipoUbicacion == CartaPorteUbicacionTipoUbicacion.Destino)
                    {
                        if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DistanciaRecorrida", item.DistanciaRecorrida.ToString(mascaraDeSalida).Replace(",", ""));
                        }
                    }

                    // The Domicilio child is skipped only when TipoEstacion is exactly "02" and a
                    // rail block exists. In every other case the address is written and
                    // item.Domicilio is dereferenced without a check, so it must be set. The
                    // FiguraTransporte address further down checks for null first.
                    bool domic = true;
                    if (item.TipoEstacion == "02" && comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
                    {
                        domic = false;
                    }

                    if (domic)
                    {
                        // The Domicilio element is a child of Ubicacion, so it opens only after
                        // all of the location's attributes have been written.
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Domicilio");

                        // Each optional address part is written only when it holds non-whitespace
                        // text, so a Calle of "   " is dropped rather than written as spaces.
                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        }

                        // Estado, Pais and CodigoPostal have no blank check and are written every
                        // time the address element is.
                        this.CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        this.CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);

                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }

                    // This closes the Ubicacion opened at the top of the loop body, so each
                    // location is a self-contained element whether or not its Domicilio was
                    // written.
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // Mercancias is written even when the complement has no goods. It stays open through
            // the goods loop and all four transport-mode blocks, which makes Autotransporte,
            // TransporteMaritimo, TransporteAereo and TransporteFerroviario its children rather
            // than siblings.
            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Mercancias");
            // PesoBrutoTotal and UnidadPeso are written unconditionally; the weight goes through
            // the shared mask.
            this.CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoTotal", comprobante.Complemento.CartaPorte30.Mercancias.PesoBrutoTotal.ToString(mascaraDeSalida).Replace(",", ""));
            this.CfdiWriteAttribute(generar_cadena, writer, "UnidadPeso", comprobante.Complemento.CartaPorte30.Mercancias.UnidadPeso);

            // PesoNetoTotal is written only when a sea or rail block is present. For road or air
            // shipments the value is ignored even if it is set.
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null || comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "PesoNetoTotal", comprobante.Complemento.CartaPorte30.Mercancias.PesoNetoTotal.ToString(mascaraDeSalida).Replace(",", ""));
            }

            // NumTotalMercancias is written with plain ToString and not the mask. It is taken as
            // entered and is not compared with the length of the Mercancia array here.
            this.CfdiWriteAttribute(generar_cadena, writer, "NumTotalMercancias", comprobante.Complemento.CartaPorte30.Mercancias.NumTotalMercancias.ToString());

            // CargoPorTasacion needs both an air block and a value above zero. A zero or negative
            // charge is left out even for air shipments.
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null && comprobante.Complemento.CartaPorte30.Mercancias.CargoPorTasacion > 0)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "CargoPorTasacion", comprobante.Complemento.CartaPorte30.Mercancias.CargoPorTasacion.ToString(mascaraDeSalida).Replace(",", ""));
            }

            // Like RegistroISTMO, this bool becomes the literal "Sí" when true and is omitted when
            // false.
            if (comprobante.Complemento.CartaPorte30.Mercancias.LogisticaInversaRecoleccionDevolucion)
            {
                this.CfdiWriteAttribute(generar_cadena, writer, "LogisticaInversaRecoleccionDevolucion", "Sí");
            }

            // One Mercancia element is written per goods item. Its attributes come first; its
            // children then follow in a fixed order: DocumentacionAduanera, GuiasIdentificacion,
            // CantidadTransporta, DetalleMercancia.
            if (comprobante.Complemento.CartaPorte30.Mercancias.Mercancia != null && comprobante.Complemento.CartaPorte30.Mercancias.Mercancia.Length > 0)
            {
                foreach (var mercancia in comprobante.Complemento.CartaPorte30.Mercancias.Mercancia)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Mercancia");

                    this.CfdiWriteAttribute(generar_cadena, writer, "BienesTransp", mercancia.BienesTransp);

                    // ClaveSTCC needs both a rail block and a non-blank value; in any other mode
                    // it is dropped even if filled.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null && !string.IsNullOrWhiteSpace(mercancia.ClaveSTCC))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "ClaveSTCC", mercancia.ClaveSTCC);
                    }

                    this.CfdiWriteAttribute(generar_cadena, writer, "Descripcion", mercancia.Descripcion);
                    // Cantidad goes through the shared mask, so a quantity of 4 with two decimals
                    // is written as "4.00".
                    this.CfdiWriteAttribute(generar_cadena, writer, "Cantidad", mercancia.Cantidad.ToString(mascaraDeSalida).Replace(",", ""));
                    this.CfdiWriteAttribute(generar_cadena, writer, "ClaveUnidad", mercancia.ClaveUnidad);

                    if (!string.IsNullOrWhiteSpace(mercancia.Unidad))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "Unidad", mercancia.Unidad);
                    }

                    // Dimensiones is written only for road or air shipments, and only when it has
                    // text. For sea or rail it is ignored even if filled.
                    if (!string.IsNullOrWhiteSpace(mercancia.Dimensiones))
                    {
                        if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null || comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Dimensiones", mercancia.Dimensiones);
                        }
                    }

                    // MaterialPeligroso is written when its Specified flag is set or when the
                    // value is Sí. Sí therefore always appears, but No appears only when Specified
                    // is true. Example: Specified false with value No leaves the attribute out.
                    if (mercancia.MaterialPeligrosoSpecified || mercancia.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "MaterialPeligroso", mercancia.MaterialPeligroso.ToString());
                    }

                    // When the goods are flagged Sí, CveMaterialPeligroso is written even if
                    // blank. Embalaje is written only when that key has text, and DescripEmbalaje
                    // additionally requires text of its own.
                    if (mercancia.MaterialPeligroso == CartaPorteMercanciasMercanciaMaterialPeligroso.Sí)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "CveMaterialPeligroso", mercancia.CveMaterialPeligroso);

                        if (!string.IsNullOrWhiteSpace(mercancia.CveMaterialPeligroso))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Embalaje", mercancia.Embalaje);

                            if (!string.IsNullOrWhiteSpace(mercancia.DescripEmbalaje))
                            {
                                this.CfdiWriteAttribute(generar_cadena, writer, "DescripEmbalaje", mercancia.DescripEmbalaje);
                            }
                        }
                    }

                    // Because any non-blank string is also non-null, each of these tests reduces
                    // to a null check. An empty or whitespace-only string still gets written.
                    // Every attribute in this block sits under SectorCOFEPRIS, so none of them is
                    // written when SectorCOFEPRIS is null, even if they hold values.
                    if (mercancia.SectorCOFEPRIS != null || !string.IsNullOrWhiteSpace(mercancia.SectorCOFEPRIS))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "SectorCOFEPRIS", mercancia.SectorCOFEPRIS);
                        if (mercancia.NombreIngredienteActivo != null || !string.IsNullOrWhiteSpace(mercancia.NombreIngredienteActivo))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NombreIngredienteActivo", mercancia.NombreIngredienteActivo);
                        }
                        if (mercancia.NomQuimico != null || !string.IsNullOrWhiteSpace(mercancia.NomQuimico))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NomQuimico", mercancia.NomQuimico);
                        }
                        if (mercancia.DenominacionGenericaProd != null || !string.IsNullOrWhiteSpace(mercancia.DenominacionGenericaProd))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DenominacionGenericaProd", mercancia.DenominacionGenericaProd);
                        }
                        if (mercancia.DenominacionDistintivaProd != null || !string.IsNullOrWhiteSpace(mercancia.DenominacionDistintivaProd))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DenominacionDistintivaProd", mercancia.DenominacionDistintivaProd);
                        }
                        if (mercancia.Fabricante != null || !string.IsNullOrWhiteSpace(mercancia.Fabricante))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Fabricante", mercancia.Fabricante);
                        }
                        if (mercancia.FechaCaducidad != null || !string.IsNullOrWhiteSpace(mercancia.FechaCaducidad))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "FechaCaducidad", mercancia.FechaCaducidad);
                        }
                        if (mercancia.LoteMedicamento != null || !string.IsNullOrWhiteSpace(mercancia.LoteMedicamento))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "LoteMedicamento", mercancia.LoteMedicamento);
                        }
                        if (mercancia.FormaFarmaceutica != null || !string.IsNullOrWhiteSpace(mercancia.FormaFarmaceutica))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "FormaFarmaceutica", mercancia.FormaFarmaceutica);
                        }
                        if (mercancia.CondicionesEspTransp != null || !string.IsNullOrWhiteSpace(mercancia.CondicionesEspTransp))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "CondicionesEspTransp", mercancia.CondicionesEspTransp);
                        }
                        if (mercancia.RegistroSanitarioFolioAutorizacion != null || !string.IsNullOrWhiteSpace(mercancia.RegistroSanitarioFolioAutorizacion))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "RegistroSanitarioFolioAutorizacion", mercancia.RegistroSanitarioFolioAutorizacion);
                        }
                        if (mercancia.PermisoImportacion != null || !string.IsNullOrWhiteSpace(mercancia.PermisoImportacion))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "PermisoImportacion", mercancia.PermisoImportacion);
                        }
                        if (mercancia.FolioImpoVUCEM != null || !string.IsNullOrWhiteSpace(mercancia.FolioImpoVUCEM))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "FolioImpoVUCEM", mercancia.FolioImpoVUCEM);
                        }
                        if (mercancia.NumCAS != null || !string.IsNullOrWhiteSpace(mercancia.NumCAS))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumCAS", mercancia.NumCAS);
                        }
                        if (mercancia.RazonSocialEmpImp != null || !string.IsNullOrWhiteSpace(mercancia.RazonSocialEmpImp))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "RazonSocialEmpImp", mercancia.RazonSocialEmpImp);
                        }
                        if (mercancia.NumRegSanPlagCOFEPRIS != null || !string.IsNullOrWhiteSpace(mercancia.NumRegSanPlagCOFEPRIS))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumRegSanPlagCOFEPRIS", mercancia.NumRegSanPlagCOFEPRIS);
                        }
                        if (mercancia.DatosFabricante != null || !string.IsNullOrWhiteSpace(mercancia.DatosFabricante))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DatosFabricante", mercancia.DatosFabricante);
                        }
                        if (mercancia.DatosFormulador != null || !string.IsNullOrWhiteSpace(mercancia.DatosFormulador))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DatosFormulador", mercancia.DatosFormulador);
                        }
                        if (mercancia.DatosMaquilador != null || !string.IsNullOrWhiteSpace(mercancia.DatosMaquilador))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DatosMaquilador", mercancia.DatosMaquilador);
                        }
                        if (mercancia.UsoAutorizado != null || !string.IsNullOrWhiteSpace(mercancia.UsoAutorizado))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "UsoAutorizado", mercancia.UsoAutorizado);
                        }
                    }

                    // PesoEnKg has no condition and is written for every goods item through the
                    // shared mask.
                    this.CfdiWriteAttribute(generar_cadena, writer, "PesoEnKg", mercancia.PesoEnKg.ToString(mascaraDeSalida).Replace(",", ""));

                    // In air shipments ValorMercancia is always written, zero included; in other
                    // modes only a positive value is written. Example: road with 0 is omitted,
                    // while air with 0 and two decimals gives "0.00".
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null || mercancia.ValorMercancia > 0)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "ValorMercancia", mercancia.ValorMercancia.ToString(mascaraDeSalida).Replace(",", ""));
                    }

                    // Moneda follows the same rule: it is forced for air shipments, where it may
                    // be blank, and otherwise written only when it has text.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null || !string.IsNullOrWhiteSpace(mercancia.Moneda))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "Moneda", mercancia.Moneda);
                    }

                    // FraccionArancelaria and the material attributes belong only to international
                    // shipments. FraccionArancelaria is written unconditionally there, even when
                    // blank.
                    if (comprobante.Complemento.CartaPorte30.TranspInternac == CartaPorteTranspInternac.Sí)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "FraccionArancelaria", mercancia.FraccionArancelaria);

                        // UUIDComercioExt appears only when the complement's direction is Salida
                        // and the value has text. Entrada shipments never carry it.
                        if (comprobante.Complemento.CartaPorte30.EntradaSalidaMerc == CartaPorteEntradaSalidaMerc.Salida)
                        {
                            if (!string.IsNullOrWhiteSpace(mercancia.UUIDComercioExt))
                            {
                                this.CfdiWriteAttribute(generar_cadena, writer, "UUIDComercioExt", mercancia.UUIDComercioExt);
                            }
                        }

                        // TipoMateria and DescripcionMateria use the same null-only test as the
                        // COFEPRIS fields, so an empty string is still written.
                        if (mercancia.TipoMateria != null || !string.IsNullOrWhiteSpace(mercancia.TipoMateria))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "TipoMateria", mercancia.TipoMateria);
                        }
                        if (mercancia.DescripcionMateria != null || !string.IsNullOrWhiteSpace(mercancia.DescripcionMateria))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "DescripcionMateria", mercancia.DescripcionMateria);
                        }
                    }

                    // Each DocumentacionAduanera entry becomes its own child element with all four
                    // attributes written unconditionally. There is no wrapper element around the
                    // entries.
                    if (mercancia.DocumentacionAduanera != null && mercancia.DocumentacionAduanera.Length > 0)
                    {
                        foreach (var item in mercancia.DocumentacionAduanera)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:DocumentacionAduanera");
                            this.CfdiWriteAttribute(generar_cadena, writer, "TipoDocumento", item.TipoDocumento);
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumPedimento", item.NumPedimento);
                            this.CfdiWriteAttribute(generar_cadena, writer, "IdentDocAduanero", item.IdentDocAduanero);
                            this.CfdiWriteAttribute(generar_cadena, writer, "RFCImpo", item.RFCImpo);
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }

                    if (mercancia.GuiasIdentificacion != null && mercancia.GuiasIdentificacion.Length > 0)
                    {
                        foreach (var item in mercancia.GuiasIdentificacion)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:GuiasIdentificacion");
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroGuiaIdentificacion", item.NumeroGuiaIdentificacion);
                            this.CfdiWriteAttribute(generar_cadena, writer, "DescripGuiaIdentificacion", item.DescripGuiaIdentificacion);
                            // PesoGuiaIdentificacion uses plain ToString, not the mask. Its text
                            // follows the default formatting for its type and the current culture
                            // rather than the configured decimal count.
                            this.CfdiWriteAttribute(generar_cadena, writer, "PesoGuiaIdentificacion", item.PesoGuiaIdentificacion.ToString());
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }

                    // Array.FindAll counts the Destino locations and throws ArgumentNullException
                    // when Ubicaciones is null, so goods with CantidadTransporta entries need the
                    // locations array to be set. Example: Origen, Destino, Destino gives a count
                    // of 2, so the entries are written; Origen, Destino gives 1, so they are
                    // skipped, although the location loop has already written IDUbicacion because
                    // the entries exist.
                    if (mercancia.CantidadTransporta != null && mercancia.CantidadTransporta.Length > 0)
                    {
                        if (System.Array.FindAll(comprobante.Complemento.CartaPorte30.Ubicaciones, x => x.TipoUbicacion == CartaPorteUbicacionTipoUbicacion.Destino).Length > 1)
                        {
                            foreach (var item in mercancia.CantidadTransporta)
                            {
                                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:CantidadTransporta");
                                this.CfdiWriteAttribute(generar_cadena, writer, "Cantidad", item.Cantidad.ToString(mascaraDeSalida).Replace(",", ""));
                                this.CfdiWriteAttribute(generar_cadena, writer, "IDOrigen", item.IDOrigen);
                                this.CfdiWriteAttribute(generar_cadena, writer, "IDDestino", item.IDDestino);

                                // CvesTransporte needs more than one goods item and a result above
                                // 1 from the CantidadTransporte helper. Both values come from the
                                // whole receipt, so the test gives the same answer for every entry
                                // of every goods item.
                                if (comprobante.Complemento.CartaPorte30.Mercancias.Mercancia.Length > 1 && this.CantidadTransporte(comprobante) > 1)
                                {
                                    this.CfdiWriteAttribute(generar_cadena, writer, "CvesTransporte", item.CvesTransporte);
                                }

                                this.CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }
                    }
                    // When the maritime block exists, every goods item gets a DetalleMercancia
                    // child. mercancia.DetalleMercancia is dereferenced without a check, so each
                    // item must carry one.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:DetalleMercancia");
                        this.CfdiWriteAttribute(generar_cadena, writer, "UnidadPesoMerc", mercancia.DetalleMercancia.UnidadPesoMerc);
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoBruto", mercancia.DetalleMercancia.PesoBruto.ToString(mascaraDeSalida).Replace(",", ""));
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoNeto", mercancia.DetalleMercancia.PesoNeto.ToString(mascaraDeSalida).Replace(",", ""));
                        this.CfdiWriteAttribute(generar_cadena, writer, "PesoTara", mercancia.DetalleMercancia.PesoTara.ToString(mascaraDeSalida).Replace(",", ""));
                        // NumPiezas is left out when it is zero or less. It goes through the same
                        // mask as the weights, so with two decimals 3 is written as "3.00".
                        if (mercancia.DetalleMercancia.NumPiezas > 0)
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumPiezas", mercancia.DetalleMercancia.NumPiezas.ToString(mascaraDeSalida).Replace(",", ""));
                        }
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    // This closes the Mercancia element opened for this goods item. It has to come
                    // after DetalleMercancia so that the detail stays nested inside its goods
                    // item.
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }
            }

            // The road block writes its two permit attributes, then the required
            // IdentificacionVehicular child, then the optional Seguros and Remolques children, in
            // that order. IdentificacionVehicular is dereferenced without a check, so a road block
            // must include it.
            if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Autotransporte");
                this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.PermSCT);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.NumPermisoSCT);
                // IdentificacionVehicular is closed straight after its four attributes, which
                // makes Seguros and Remolques its siblings under Autotransporte rather than its
                // children.
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:IdentificacionVehicular");
                this.CfdiWriteAttribute(generar_cadena, writer, "ConfigVehicular", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular);
                this.CfdiWriteAttribute(generar_cadena, writer, "PesoBrutoVehicular", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.IdentificacionVehicular.PesoBrutoVehicular.ToString(mascaraDeSalida).Replace(",", ""));
                this.CfdiWriteAttribute(generar_cadena, writer, "PlacaVM", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM);
                // AnioModeloVM is written with plain ToString, so the year appears as a bare
                // number without decimals.
                this.CfdiWriteAttribute(generar_cadena, writer, "AnioModeloVM", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM.ToString());
                this.CfdiWriteEndElement(generar_cadena, writer);
                // Seguros is optional as a whole. Once present, AseguraRespCivil and
                // PolizaRespCivil are always written, while the environmental and cargo insurance
                // pairs each appear only when they have text.
                if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros != null)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Seguros");
                    this.CfdiWriteAttribute(generar_cadena, writer, "AseguraRespCivil", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.AseguraRespCivil);
                    this.CfdiWriteAttribute(generar_cadena, writer, "PolizaRespCivil", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PolizaRespCivil);

                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "AseguraMedAmbiente", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente);
                    }

                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "PolizaMedAmbiente", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente);
                    }

                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.AseguraCarga))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "AseguraCarga", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.AseguraCarga);
                    }

                    if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PolizaCarga))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "PolizaCarga", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PolizaCarga);
                    }

                    // PrimaSeguro is written only when it is above zero; a zero premium is treated
                    // as absent.
                    if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PrimaSeguro > 0)
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "PrimaSeguro", comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Seguros.PrimaSeguro.ToString(mascaraDeSalida).Replace(",", ""));
                    }

                    this.CfdiWriteEndElement(generar_cadena, writer);
                }

                // Unlike most lists in this method, trailers get a Remolques wrapper with one
                // Remolque child per entry. The wrapper is written only when there is at least one
                // trailer.
                if (comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Remolques != null && comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Remolques.Length > 0)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Remolques");
                    foreach (var remolque in comprobante.Complemento.CartaPorte30.Mercancias.Autotransporte.Remolques)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Remolque");
                        this.CfdiWriteAttribute(generar_cadena, writer, "SubTipoRem", remolque.SubTipoRem);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Placa", remolque.Placa);
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                    this.CfdiWriteEndElement(generar_cadena, writer);
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // The maritime block always writes TipoEmbarcacion, Matricula, NumeroOMI,
            // NacionalidadEmbarc, UnidadesDeArqBruto, TipoCarga, NombreAgenteNaviero and
            // NumAutorizacionNaviero. Every other attribute depends on having text or a positive
            // value. All of its attributes come before the container and trailer children.
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:TransporteMaritimo");

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.PermSCT))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.PermSCT);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumPermisoSCT))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumPermisoSCT);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NombreAseg))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumPolizaSeguro))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumPolizaSeguro);
                }

                this.CfdiWriteAttribute(generar_cadena, writer, "TipoEmbarcacion", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.TipoEmbarcacion);
                this.CfdiWriteAttribute(generar_cadena, writer, "Matricula", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Matricula);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumeroOMI", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumeroOMI);

                // AnioEmbarcacion uses zero to mean absent: only a positive year is written, and
                // it is written with plain ToString.
                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.AnioEmbarcacion > 0)
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "AnioEmbarcacion", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.AnioEmbarcacion.ToString());
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NombreEmbarc))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarc", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NombreEmbarc);
                }

                this.CfdiWriteAttribute(generar_cadena, writer, "NacionalidadEmbarc", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NacionalidadEmbarc);
                this.CfdiWriteAttribute(generar_cadena, writer, "UnidadesDeArqBruto", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.UnidadesDeArqBruto.ToString(mascaraDeSalida).Replace(",", ""));
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoCarga", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.TipoCarga);

                // Eslora, Manga, Calado and Puntal are each written only when positive and go
                // through the shared mask. A dimension of 0 is omitted rather than written as
                // "0.00".
                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Eslora > 0)
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "Eslora", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Eslora.ToString(mascaraDeSalida).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Manga > 0)
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "Manga", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Manga.ToString(mascaraDeSalida).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Calado > 0)
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "Calado", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Calado.ToString(mascaraDeSalida).Replace(",", ""));
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Puntal > 0)
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "Puntal", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Puntal.ToString(mascaraDeSalida).Replace(",", ""));
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.LineaNaviera))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "LineaNaviera", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.LineaNaviera);
                }

                this.CfdiWriteAttribute(generar_cadena, writer, "NombreAgenteNaviero", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NombreAgenteNaviero);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumAutorizacionNaviero", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumAutorizacionNaviero);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumViaje))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumViaje", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumViaje);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumConocEmbarc))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumConocEmbarc", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.NumConocEmbarc);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.PermisoTempNavegacion))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "PermisoTempNavegacion", comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.PermisoTempNavegacion);
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Contenedor != null && comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Contenedor.Length > 0) //Sobre las muestras coloque en la guía : Cuando se exprese la circunstancia de que el Transporte Marítimo no cuente con contenedores, este nodo no se insertará en el nodo Mercancias.
                {
                    // Each container entry becomes a Contenedor element directly under
                    // TransporteMaritimo, with no wrapper. TipoContenedor is always written; the
                    // other five attributes appear only when they have text.
                    foreach (var item in comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.Contenedor)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Contenedor");

                        if (!string.IsNullOrWhiteSpace(item.MatriculaContenedor))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaContenedor", item.MatriculaContenedor);
                        }

                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", item.TipoContenedor);

                        if (!string.IsNullOrWhiteSpace(item.NumPrecinto))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumPrecinto", item.NumPrecinto);
                        }

                        if (!string.IsNullOrWhiteSpace(item.IdCCPRelacionado))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "IdCCPRelacionado", item.IdCCPRelacionado);
                        }
                        if (!string.IsNullOrWhiteSpace(item.PlacaVMCCP))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "PlacaVMCCP", item.PlacaVMCCP);
                        }
                        if (!string.IsNullOrWhiteSpace(item.FechaCertificacionCCP))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "FechaCertificacionCCP", item.FechaCertificacionCCP);
                        }
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                // Each maritime trailer is written as its own RemolquesCCP element directly under
                // TransporteMaritimo. This differs from the road block, which uses a Remolques
                // wrapper around Remolque children.
                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.RemolquesCCP != null && comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.RemolquesCCP.Length > 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte30.Mercancias.TransporteMaritimo.RemolquesCCP)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:RemolquesCCP");
                        this.CfdiWriteAttribute(generar_cadena, writer, "SubTipoRemCCP", item.SubTipoRemCCP);
                        this.CfdiWriteAttribute(generar_cadena, writer, "PlacaCCP", item.PlacaCCP);
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // For air shipments, PermSCT, NumPermisoSCT, NumeroGuia and CodigoTransportista are
            // written unconditionally, and the remaining attributes only when they have text.
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:TransporteAereo");
                this.CfdiWriteAttribute(generar_cadena, writer, "PermSCT", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.PermSCT);
                this.CfdiWriteAttribute(generar_cadena, writer, "NumPermisoSCT", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NumPermisoSCT);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.MatriculaAeronave))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaAeronave", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.MatriculaAeronave);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NombreAseg))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NumPolizaSeguro))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NumPolizaSeguro);
                }

                this.CfdiWriteAttribute(generar_cadena, writer, "NumeroGuia", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NumeroGuia);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.LugarContrato))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "LugarContrato", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.LugarContrato);
                }

                this.CfdiWriteAttribute(generar_cadena, writer, "CodigoTransportista", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.CodigoTransportista);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.RFCEmbarcador))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "RFCEmbarcador", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.RFCEmbarcador);
                }

                // The foreign-identity pair repeats the trimmed, upper-cased RFC comparison used
                // for locations. Because it follows RFCEmbarcador and comes before
                // NombreEmbarcador, the attribute order stays fixed regardless of which branches
                // run.
                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.RFCEmbarcador) && comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.RFCEmbarcador.Trim().ToUpper() == "XEXX010101000")
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribEmbarc", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NumRegIdTribEmbarc);
                    this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalEmbarc", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NombreEmbarcador))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreEmbarcador", comprobante.Complemento.CartaPorte30.Mercancias.TransporteAereo.NombreEmbarcador);
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // The rail block always writes TipoDeServicio and TipoDeTrafico. Each DerechosDePaso
            // entry and each Carro entry becomes a direct child with no wrapper, and every Carro
            // may nest its own Contenedor children.
            if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario != null)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:TransporteFerroviario");
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoDeServicio", comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.TipoDeServicio);
                this.CfdiWriteAttribute(generar_cadena, writer, "TipoDeTrafico", comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.TipoDeTrafico);

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.NombreAseg))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreAseg", comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.NombreAseg);
                }

                if (!string.IsNullOrWhiteSpace(comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.NumPolizaSeguro))
                {
                    this.CfdiWriteAttribute(generar_cadena, writer, "NumPolizaSeguro", comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.NumPolizaSeguro);
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.DerechosDePaso != null && comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.DerechosDePaso.Length > 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.DerechosDePaso)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:DerechosDePaso");
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoDerechoDePaso", item.TipoDerechoDePaso);
                        this.CfdiWriteAttribute(generar_cadena, writer, "KilometrajePagado", item.KilometrajePagado.ToString(mascaraDeSalida).Replace(",", ""));
                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                if (comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.Carro != null && comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.Carro.Length > 0)
                {
                    foreach (var item in comprobante.Complemento.CartaPorte30.Mercancias.TransporteFerroviario.Carro)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Carro");
                        this.CfdiWriteAttribute(generar_cadena, writer, "TipoCarro", item.TipoCarro);
                        this.CfdiWriteAttribute(generar_cadena, writer, "MatriculaCarro", item.MatriculaCarro);
                        this.CfdiWriteAttribute(generar_cadena, writer, "GuiaCarro", item.GuiaCarro);
                        // ToneladasNetasCarro, and the container weights below it, go through the
                        // shared mask like every other decimal in the rail block.
                        this.CfdiWriteAttribute(generar_cadena, writer, "ToneladasNetasCarro", item.ToneladasNetasCarro.ToString(mascaraDeSalida).Replace(",", ""));

                        // These Contenedor elements sit inside their Carro and are built from a
                        // different entity type than the maritime containers: they carry two
                        // weights instead of registration and seal data.
                        if (item.Contenedor != null && item.Contenedor.Length > 0)
                        {
                            foreach (var cont in item.Contenedor)
                            {
                                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Contenedor");
                                this.CfdiWriteAttribute(generar_cadena, writer, "TipoContenedor", cont.TipoContenedor);
                                this.CfdiWriteAttribute(generar_cadena, writer, "PesoContenedorVacio", cont.PesoContenedorVacio.ToString(mascaraDeSalida).Replace(",", ""));
                                this.CfdiWriteAttribute(generar_cadena, writer, "PesoNetoMercancia", cont.PesoNetoMercancia.ToString(mascaraDeSalida).Replace(",", ""));
                                this.CfdiWriteEndElement(generar_cadena, writer);
                            }
                        }

                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // This closes Mercancias and must come after all four transport-mode blocks, since
            // those are its children. FiguraTransporte, written next, is therefore a sibling of
            // Mercancias under CartaPorte.
            this.CfdiWriteEndElement(generar_cadena, writer);

            // FiguraTransporte has a wrapper that is written only when the array has at least one
            // entry; each entry becomes a TiposFigura child.
            if (comprobante.Complemento.CartaPorte30.FiguraTransporte != null && comprobante.Complemento.CartaPorte30.FiguraTransporte.Length > 0)
            {
                this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:FiguraTransporte");
                foreach (var item in comprobante.Complemento.CartaPorte30.FiguraTransporte)
                {
                    this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:TiposFigura");
                    this.CfdiWriteAttribute(generar_cadena, writer, "TipoFigura", item.TipoFigura);

                    if (!string.IsNullOrWhiteSpace(item.RFCFigura))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "RFCFigura", item.RFCFigura);
                    }

                    if (!string.IsNullOrWhiteSpace(item.NumLicencia))
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumLicencia", item.NumLicencia);
                    }

                    // NombreFigura is written unconditionally, while RFCFigura and NumLicencia
                    // before it appear only when they have text.
                    this.CfdiWriteAttribute(generar_cadena, writer, "NombreFigura", item.NombreFigura);

                    // Just as for locations, the foreign tax id and residence are written only
                    // when RFCFigura matches the fixed value after trimming and upper-casing.
                    if (!string.IsNullOrWhiteSpace(item.RFCFigura) && item.RFCFigura.Trim().ToUpper() == "XEXX010101000")
                    {
                        this.CfdiWriteAttribute(generar_cadena, writer, "NumRegIdTribFigura", item.NumRegIdTribFigura);
                        this.CfdiWriteAttribute(generar_cadena, writer, "ResidenciaFiscalFigura", item.ResidenciaFiscalFigura);
                    }

                    // PartesTransporte children are written before Domicilio, so the two kinds of
                    // child always appear in that order inside TiposFigura.
                    if (item.PartesTransporte != null && item.PartesTransporte.Length > 0)
                    {
                        foreach (var pt in item.PartesTransporte)
                        {
                            this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:PartesTransporte");
                            this.CfdiWriteAttribute(generar_cadena, writer, "ParteTransporte", pt.ParteTransporte);
                            this.CfdiWriteEndElement(generar_cadena, writer);
                        }
                    }

                    // Here the address is optional and checked for null, unlike the location
                    // address, which is written whenever the rail-station rule allows it. Inside
                    // it, the same blank checks and the same three unconditional fields apply.
                    if (item.Domicilio != null)
                    {
                        this.CfdiWriteStartElement(generar_cadena, writer, "cartaporte30:Domicilio");

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Calle))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Calle", item.Domicilio.Calle);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroExterior))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroExterior", item.Domicilio.NumeroExterior);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.NumeroInterior))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "NumeroInterior", item.Domicilio.NumeroInterior);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Colonia))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Colonia", item.Domicilio.Colonia);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Localidad))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Localidad", item.Domicilio.Localidad);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Referencia))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Referencia", item.Domicilio.Referencia);
                        }

                        if (!string.IsNullOrWhiteSpace(item.Domicilio.Municipio))
                        {
                            this.CfdiWriteAttribute(generar_cadena, writer, "Municipio", item.Domicilio.Municipio);
                        }

                        this.CfdiWriteAttribute(generar_cadena, writer, "Estado", item.Domicilio.Estado);
                        this.CfdiWriteAttribute(generar_cadena, writer, "Pais", item.Domicilio.Pais);
                        this.CfdiWriteAttribute(generar_cadena, writer, "CodigoPostal", item.Domicilio.CodigoPostal);

                        this.CfdiWriteEndElement(generar_cadena, writer);
                    }

                    this.CfdiWriteEndElement(generar_cadena, writer);
                }

                this.CfdiWriteEndElement(generar_cadena, writer);
            }

            // This closes the CartaPorte element opened at the start. The only early return comes
            // before that element is opened, so no path through the method leaves the element
            // open.
            this.CfdiWriteEndElement(generar_cadena, writer);
        }
    }
}
