/*
 * Serializes a Comprobante entity graph into the prefixed cfdi XML document and returns it as
 * UTF-8 bytes. One XmlTextWriter over a MemoryStream is driven strictly top-down. First come the
 * root's namespace declarations, xsi:schemaLocation and header attributes. Then the children
 * follow in a fixed order: related documents, Emisor, Receptor, Conceptos, document-level
 * Impuestos, and a Complemento holding whichever complement blocks are present. Null, empty, zero
 * or count tests on the entity decide whether each optional attribute or element appears. Numbers
 * go through .NET "N" format patterns with the thousands commas stripped. The Carta Porte
 * complement is written by GeneraXml_CartaPorte20 into the same open writer, so the order of calls
 * here is the structure of the output.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;

using CFDLib.Enumerations;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Complementos.RecepcionPagos;

namespace CFDLib
{
    public partial class CFD33
    {
        
        /// <summary>
        /// Builds the whole document in one pass and returns its bytes. CantidadDecimales sets the
        /// decimal places used for most monetary amounts through the "N" pattern built below.
        /// configuracion is only passed on to GeneraXml_CartaPorte20. Several values are trimmed or
        /// iterated without a null check, so a null there throws and no bytes are returned. These
        /// are Version, Sello, NoCertificado, Certificado, Moneda, TipoDeComprobante,
        /// LugarExpedicion, Emisor.Rfc, Emisor.RegimenFiscal, Receptor.Rfc, Receptor.UsoCFDI and
        /// Conceptos.Concepto.
        /// </summary>
        public byte[] GeneraArchivoXml(Entities.Cfd33.Comprobante comprobante, short CantidadDecimales, CFDLib.Entities.ConfiguracionEntity configuracion)
        {
            // Receives the stream contents only after the root element is closed and the writer is
            // closed, so it is never a partly written document when returned.
            byte[] bytCfdi = null;

            // The catch below only rethrows, so every failure, whether from a null required field,
            // an unparsable number string or the writer itself, reaches the caller as an
            // exception.
            try
            {
                // Format pattern shared by most amounts. CantidadDecimales 2 gives "N2", so 1234.5
                // is formatted as "1,234.50" in a culture that groups with commas, and the Replace
                // calls that follow turn it into "1234.50". CantidadDecimales 0 gives "N0", which
                // prints no decimal part.
                var n_decimales = string.Format("N{0}", CantidadDecimales);

                // The whole document is built in memory; its bytes are copied out with ToArray
                // once the writer has been closed.
                MemoryStream ms = new MemoryStream();
                // Every element and attribute in this method, and in GeneraXml_CartaPorte20, goes
                // through this one writer, which encodes the text as UTF-8 into ms.
                XmlTextWriter w = new XmlTextWriter(ms, Encoding.UTF8);
                // Writes the XML declaration, which has to precede the root element.
                w.WriteStartDocument();

                // Parent.
                w.Formatting = System.Xml.Formatting.Indented;
                // Root element. Every attribute of cfdi:Comprobante must be written before its
                // first child element (cfdi:CfdiRelacionados or cfdi:Emisor), because once the
                // writer moves on to element content it cannot add attributes to the open element.
                // That is why all namespace declarations and header fields come first.
                w.WriteStartElement("cfdi:Comprobante");
                // Element names are written with their prefix as part of the name, so each prefix
                // used later (cfdi, terceros, implocal, nomina12 and the rest) is declared here as
                // an xmlns: attribute on the root so a namespace-aware reader can resolve it.
                w.WriteStartAttribute("xmlns:cfdi");
                w.WriteString("http://www.sat.gob.mx/cfd/3");
                w.WriteEndAttribute();
                // The xsi prefix is needed for the xsi:schemaLocation attribute written further
                // down.
                w.WriteStartAttribute("xmlns:xsi");
                w.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                w.WriteEndAttribute();

                // The terceros prefix is declared only when the Concepto list exists and at least
                // one concept carries a ComplementoConcepto with PorCuentadeTerceros set. The same
                // three-part test adds the terceros schema pair, and a similar per-concept test
                // opens cfdi:ComplementoConcepto in the concept loop.
                if (comprobante.Conceptos?.Concepto != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto?.PorCuentadeTerceros != null) != null)
                {
                    w.WriteStartAttribute("xmlns:terceros");
                    w.WriteString("http://www.sat.gob.mx/terceros");
                    w.WriteEndAttribute();
                }

                // Declared whenever local taxes are present; the same null test later opens the
                // implocal:ImpuestosLocales element inside the Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    w.WriteStartAttribute("xmlns:implocal");
                    w.WriteString("http://www.sat.gob.mx/implocal");
                    w.WriteEndAttribute();
                }

                // ComplementoDetallista hangs off the comprobante itself rather than off
                // Complemento; in this method it only contributes the namespace declaration and
                // the schema pair.
                if (comprobante.ComplementoDetallista != null)
                {
                    w.WriteStartAttribute("xmlns:detallista");
                    w.WriteString("http://www.sat.gob.mx/detallista");
                    w.WriteEndAttribute();
                }

                // Declared when ServiciosParciales is non-null, even if the list is empty. The
                // cfdi:Complemento wrapper itself needs at least one entry in that list.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    w.WriteStartAttribute("xmlns:servicioparcial");
                    w.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    w.WriteEndAttribute();
                }

                // Requires at least one ComercioExterior entry. The same count test adds the
                // schema pair and helps decide whether cfdi:Complemento is opened.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    w.WriteStartAttribute("xmlns:cce11");
                    w.WriteString("http://www.sat.gob.mx/ComercioExterior11");
                    w.WriteEndAttribute();
                }

                // The ine prefix is declared for any non-null INEConstruccion list, empty or not.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    w.WriteStartAttribute("xmlns:ine");
                    w.WriteString("http://www.sat.gob.mx/ine");
                    w.WriteEndAttribute();
                }

                // Leyendas need a non-null LeyendasFiscales, a non-null list and at least one
                // entry. The leyendasFisc:LeyendasFiscales block below uses the identical test, so
                // prefix and element always appear together.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    w.WriteStartAttribute("xmlns:leyendasFisc");
                    w.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    w.WriteEndAttribute();
                }

                // xsi:schemaLocation is a whitespace-separated list of namespace and schema-file
                // pairs. It starts with the base pair, and every present complement appends its
                // own pair with a leading space. The leading space of the first pair is removed by
                // the Trim when the attribute is written, so a document with no complements
                // carries just the base pair.
                var schemaLocation = " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv33.xsd";
                // Same condition as the implocal declaration above, so the prefix and its schema
                // pair are emitted together.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                    schemaLocation += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                // Same test as the detallista declaration; only ComplementoDetallista being
                // non-null matters.
                if (comprobante.ComplementoDetallista != null)
                    schemaLocation += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                // The Pagos pair needs at least one payment. The pago10 declaration and the
                // pago10:Pagos element use this same three-level test.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/Pagos http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd";
                }
                // CartaPorte20 adds its pair whenever the entity is set. Its elements come from
                // GeneraXml_CartaPorte20, not from this method.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/CartaPorte20 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte20.xsd";
                }
                // Mirrors the cce11 declaration above: a non-null list with at least one entry.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd";
                }
                // Unlike the Complemento opening test, this only checks INEConstruccion for null,
                // so an empty list still adds the pair.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                }
                // The payroll pair needs at least one NominaEntity12 entry, while the nomina12
                // declaration further down only needs a non-null list.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null && comprobante.Complemento.NominaEntity12.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                }

                // Notarial and used-vehicle pairs are added whenever their single entity objects
                // are non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }

                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }
                // Added for a non-null ServiciosParciales list regardless of its count.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
                }
                // Same test as the terceros declaration, so the pair is listed only when some
                // concept carries PorCuentadeTerceros.
                if (comprobante.Conceptos?.Concepto != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto?.PorCuentadeTerceros != null) != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                }

                // Same condition as the leyendasFisc declaration and the LeyendasFiscales block.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // Written once all pairs are collected. The Trim drops the leading space left by
                // the first appended pair, giving a value that starts with the base namespace.
                w.WriteStartAttribute("xsi:schemaLocation");
                w.WriteString(schemaLocation.Trim());
                w.WriteEndAttribute();

                // These declarations follow xsi:schemaLocation in the attribute list. Attribute
                // order has no meaning in XML, so namespace resolution is the same, but the exact
                // output text depends on this order.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    w.WriteStartAttribute("xmlns:nomina12");
                    w.WriteString("http://www.sat.gob.mx/nomina12");
                    w.WriteEndAttribute();
                }

                // Declared whenever NotariosPublicos is set, matching the test that writes
                // notariospublicos:NotariosPublicos.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    w.WriteStartAttribute("xmlns:notariospublicos");
                    w.WriteString("http://www.sat.gob.mx/notariospublicos");
                    w.WriteEndAttribute();
                }

                // Declared whenever VehiculoUsado is set, matching the test that writes
                // vehiculousado:VehiculoUsado.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    w.WriteStartAttribute("xmlns:vehiculousado");
                    w.WriteString("http://www.sat.gob.mx/vehiculousado");
                    w.WriteEndAttribute();
                }

                // Same count test as the Pagos schema pair, so pago10 is declared only when there
                // is at least one payment to write.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    w.WriteStartAttribute("xmlns:pago10");
                    w.WriteString("http://www.sat.gob.mx/Pagos");
                    w.WriteEndAttribute();
                }
                // Declared whenever CartaPorte20 is set; the elements using this prefix come from
                // GeneraXml_CartaPorte20.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    w.WriteStartAttribute("xmlns:cartaporte20");
                    w.WriteString("http://www.sat.gob.mx/CartaPorte20");
                    w.WriteEndAttribute();
                }

                // Header attributes start here. Version is required: it is trimmed with no null
                // check, so a null value throws and nothing is returned.
                w.WriteStartAttribute("Version");
                w.WriteString(comprobante.Version.Trim());
                w.WriteEndAttribute();

                // Serie and Folio are optional. A null or empty value skips the attribute instead
                // of writing an empty one.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    w.WriteStartAttribute("Serie");
                    w.WriteString(comprobante.Serie.Trim());
                    w.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Folio))
                {
                    w.WriteStartAttribute("Folio");
                    // Folio is already a string, so ToString returns the same text before it is
                    // trimmed.
                    w.WriteString(comprobante.Folio.ToString().Trim());
                    w.WriteEndAttribute();
                }

                w.WriteStartAttribute("Fecha");
                // The "s" sortable pattern formats Fecha as yyyy-MM-ddTHH:mm:ss, independent of
                // culture, with no fractional seconds and no time-zone offset. The Replace calls
                // map any space to T and any slash to a dash.
                w.WriteString(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-').Trim());
                w.WriteEndAttribute();

                w.WriteStartAttribute("Sello");
                // Sello is taken as given and only trimmed; it must be non-null. The value is
                // produced elsewhere, and this method only places it in the output.
                w.WriteString(comprobante.Sello.Trim());
                w.WriteEndAttribute();

                // FormaPago is written when MetodoPago, not FormaPago, is non-empty and the type
                // is neither T nor P. The comparison ignores case, so "t" also suppresses it.
                // FormaPago is trimmed without a null check, so it must be set whenever this gate
                // passes.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                    {
                        w.WriteStartAttribute("FormaPago");
                        w.WriteString(comprobante.FormaPago.Trim());
                        w.WriteEndAttribute();
                    }

                w.WriteStartAttribute("NoCertificado");
                // NoCertificado and Certificado are both required and copied after trimming.
                w.WriteString(comprobante.NoCertificado.Trim());
                w.WriteEndAttribute();

                w.WriteStartAttribute("Certificado");
                w.WriteString(comprobante.Certificado.Trim());
                w.WriteEndAttribute();

                // CondicionesDePago needs at least one non-whitespace character, so a value of
                // only spaces skips it. The type must also be other than T, P or N, compared
                // ignoring case.
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago))
                {
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                    {
                        w.WriteStartAttribute("CondicionesDePago");
                        w.WriteString(comprobante.CondicionesDePago.Trim());
                        w.WriteEndAttribute();
                    }
                }

                // SubTotal is always written, with its text chosen by the condition below.
                w.WriteStartAttribute("SubTotal");

                // With a RecepcionPagos complement present, even one with no Pagos, the decimal's
                // own text is used, so a SubTotal of 0 prints as "0". Otherwise it is fixed to
                // n_decimales places, so 0 under N2 prints as "0.00" and 1500 as "1500.00" once
                // the comma is removed.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    w.WriteString(comprobante.SubTotal.ToString().Replace(",", "").Trim());
                }
                else
                {
                    w.WriteString(comprobante.SubTotal.ToString(n_decimales).Replace(",", "").Trim());
                }

                w.WriteEndAttribute();

                // The document discount appears only for a positive value. Zero or a negative
                // amount omits the attribute.
                if (comprobante.Descuento > 0)
                {
                    w.WriteStartAttribute("Descuento");
                    w.WriteString(comprobante.Descuento.ToString(n_decimales).Replace(",", "").Trim());
                    w.WriteEndAttribute();
                }

                w.WriteStartAttribute("Moneda");
                // Moneda is required; the TipoCambio test below also reads it.
                w.WriteString(comprobante.Moneda.Trim());
                w.WriteEndAttribute();

                // TipoCambio is written only when positive and the currency is not exactly "XXX",
                // a case-sensitive comparison. A rate of exactly 1 uses N0 and prints "1". Any
                // other rate gets six decimals, so 19.8765 prints "19.876500" and 1234.5 prints
                // "1,234.500000", which becomes "1234.500000".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    w.WriteStartAttribute("TipoCambio");
                    w.WriteString((comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0").Replace(",", "").Trim() : comprobante.TipoCambio.ToString("N6").Replace(",", "").Trim()));
                    w.WriteEndAttribute();
                }

                // Total follows the same two-way rule as SubTotal: plain decimal text when a
                // RecepcionPagos complement exists, and fixed n_decimales places otherwise.
                w.WriteStartAttribute("Total");

                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    w.WriteString(comprobante.Total.ToString().Replace(",", "").Trim());
                }
                else
                {
                    w.WriteString(comprobante.Total.ToString(n_decimales).Replace(",", "").Trim());
                }

                w.WriteEndAttribute();

                w.WriteStartAttribute("TipoDeComprobante");
                // Required. The T, P and N tests throughout the method all compare against this
                // property, ignoring case.
                w.WriteString(comprobante.TipoDeComprobante.Trim());
                w.WriteEndAttribute();

                // Same gate as FormaPago: MetodoPago non-empty and the type neither T nor P, so
                // the two attributes appear or are skipped together.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                    {
                        w.WriteStartAttribute("MetodoPago");
                        w.WriteString(comprobante.MetodoPago.Trim());
                        w.WriteEndAttribute();
                    }
                w.WriteStartAttribute("LugarExpedicion");
                // LugarExpedicion is required and always written; it is the last mandatory header
                // attribute.
                w.WriteString(comprobante.LugarExpedicion.Trim());
                w.WriteEndAttribute();

                // Optional, skipped when null or empty. After this the root gets child elements,
                // so no later code may add root attributes.
                if (!string.IsNullOrEmpty(comprobante.Confirmacion))
                {
                    w.WriteStartAttribute("Confirmacion");
                    w.WriteString(comprobante.Confirmacion.Trim());
                    w.WriteEndAttribute();
                }

                // CFDI Relacionado.
                if ((comprobante.CfdiRelacionados != null) && (comprobante.CfdiRelacionados.CfdiRelacionado != null) && (comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0))
                {
                    // The wrapper is written only when at least one related entry exists. Its
                    // TipoRelacion is then required and trimmed.
                    w.WriteStartElement("cfdi:CfdiRelacionados");

                    w.WriteStartAttribute("TipoRelacion");
                    w.WriteString(comprobante.CfdiRelacionados.TipoRelacion.Trim());
                    w.WriteEndAttribute();

                    // Each entry with a UUID becomes its own cfdi:CfdiRelacionado child.
                    foreach (CfdiRelacionado cfdiRelacionado in comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        // Entries with a null or empty UUID are skipped silently. If every UUID is
                        // empty, the wrapper is still written with TipoRelacion and no children.
                        if (!string.IsNullOrEmpty(cfdiRelacionado.UUID))
                        {
                            w.WriteStartElement("cfdi:CfdiRelacionado");
                            w.WriteStartAttribute("UUID");
                            w.WriteString(cfdiRelacionado.UUID.Trim());
                            w.WriteEndAttribute();
                            w.WriteEndElement();
                        }
                    }
                    // Closes cfdi:CfdiRelacionados before Emisor starts.
                    w.WriteEndElement();
                }

                // EMISOR.
                w.WriteStartElement("cfdi:Emisor");
                // Emisor's Rfc and RegimenFiscal are required, and Nombre is optional.
                // RegimenFiscal is written after the optional Nombre, matching the attribute order
                // used for Receptor.
                w.WriteStartAttribute("Rfc");
                w.WriteString(comprobante.Emisor.Rfc.Trim());
                w.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    w.WriteStartAttribute("Nombre");
                    w.WriteString(comprobante.Emisor.Nombre.Trim());
                    w.WriteEndAttribute();
                }

                w.WriteStartAttribute("RegimenFiscal");
                w.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                w.WriteEndAttribute();
                // Closes cfdi:Emisor; it has no child elements.
                w.WriteEndElement();

                // RECEPTOR.
                w.WriteStartElement("cfdi:Receptor");
                w.WriteStartAttribute("Rfc");
                // Receptor's Rfc and UsoCFDI are required. Nombre, ResidenciaFiscal and
                // NumRegIdTrib are each skipped when null or empty.
                w.WriteString(comprobante.Receptor.Rfc.Trim());
                w.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Receptor.Nombre))
                {
                    w.WriteStartAttribute("Nombre");
                    w.WriteString(comprobante.Receptor.Nombre.Trim());
                    w.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Receptor.ResidenciaFiscal))
                {
                    w.WriteStartAttribute("ResidenciaFiscal");
                    w.WriteString(comprobante.Receptor.ResidenciaFiscal.Trim());
                    w.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Receptor.NumRegIdTrib))
                {
                    w.WriteStartAttribute("NumRegIdTrib");
                    w.WriteString(comprobante.Receptor.NumRegIdTrib.Trim());
                    w.WriteEndAttribute();
                }

                w.WriteStartAttribute("UsoCFDI");
                w.WriteString(comprobante.Receptor.UsoCFDI.Trim());
                w.WriteEndAttribute();
                // Closes cfdi:Receptor before the concept list is opened.
                w.WriteEndElement();

                // Bloques de conceptos.
                w.WriteStartElement("cfdi:Conceptos");

                // One cfdi:Concepto per entry, in list order. Conceptos.Concepto must not be null
                // here; an empty list produces an empty cfdi:Conceptos element.
                foreach (Concepto concepto in comprobante.Conceptos.Concepto)
                {
                    w.WriteStartElement("cfdi:Concepto");
                    w.WriteStartAttribute("ClaveProdServ");
                    // ClaveProdServ, ClaveUnidad and Descripcion are required for every concept
                    // and are trimmed. NoIdentificacion and Unidad are optional.
                    w.WriteString(concepto.ClaveProdServ.Trim());
                    w.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(concepto.NoIdentificacion))
                    {
                        w.WriteStartAttribute("NoIdentificacion");
                        w.WriteString(concepto.NoIdentificacion.Trim());
                        w.WriteEndAttribute();
                    }

                    w.WriteStartAttribute("Cantidad");

                    // For payment or payroll documents (RecepcionPagos or NominaEntity12 set) the
                    // quantity keeps the decimal's own text, so 1 stays "1". Otherwise it gets six
                    // fixed decimals: 1 becomes "1.000000", and 1500 becomes "1,500.000000" and
                    // then "1500.000000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        w.WriteString(concepto.Cantidad.ToString());
                    else
                        w.WriteString(concepto.Cantidad.ToString("N6").Replace(",", ""));

                    w.WriteEndAttribute();

                    w.WriteStartAttribute("ClaveUnidad");
                    w.WriteString(concepto.ClaveUnidad.Trim());
                    w.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(concepto.Unidad))
                    {
                        w.WriteStartAttribute("Unidad");
                        w.WriteString(concepto.Unidad.Trim());
                        w.WriteEndAttribute();
                    }

                    w.WriteStartAttribute("Descripcion");
                    w.WriteString(concepto.Descripcion.Trim());
                    w.WriteEndAttribute();

                    w.WriteStartAttribute("ValorUnitario");

                    // Same switch as Cantidad. The decimal's own text is used for payment or
                    // payroll documents, and six fixed decimals otherwise; for example 250.5
                    // becomes "250.500000".
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        w.WriteString(concepto.ValorUnitario.ToString().Replace(",", ""));
                    else
                        w.WriteString(concepto.ValorUnitario.ToString("N6").Replace(",", ""));

                    w.WriteEndAttribute();

                    w.WriteStartAttribute("Importe");

                    // Importe switches on RecepcionPagos only, unlike Cantidad and ValorUnitario.
                    // A payroll concept therefore still gets n_decimales places here, so 0 under
                    // N2 prints "0.00".
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        w.WriteString(concepto.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        w.WriteString(concepto.Importe.ToString(n_decimales).Replace(",", ""));
                    }

                    w.WriteEndAttribute();

                    // The concept discount appears only when positive and uses n_decimales.
                    if (concepto.Descuento > 0)
                    {
                        w.WriteStartAttribute("Descuento");
                        w.WriteString(concepto.Descuento.ToString(n_decimales).Replace(",", ""));
                        w.WriteEndAttribute();
                    }

                    // Concept-level taxes are skipped entirely for type T, in any case. Every
                    // other type writes them when present.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0)
                    {
                        if (concepto.Impuestos != null)
                        {
                            // cfdi:Impuestos is opened only if there is at least one transfer or
                            // one withholding, so an Impuestos object with empty lists leaves no
                            // empty element. Once Traslados or Retenciones is non-null, its inner
                            // list is counted without a further null check.
                            if ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0) ||
                                    (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0))
                            {
                                w.WriteStartElement("cfdi:Impuestos");

                                // Within a concept, Traslados are written before Retenciones; the
                                // document-level block further down uses the opposite order.
                                if (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0)
                                {
                                    w.WriteStartElement("cfdi:Traslados");

                                    foreach (Traslado traslado in concepto.Impuestos.Traslados.Traslado)
                                    {
                                        // Each transfer becomes a cfdi:Traslado whose attributes
                                        // depend on the factor and amounts as follows.
                                        w.WriteStartElement("cfdi:Traslado");

                                        // Base is omitted when zero or negative, and otherwise
                                        // formatted with n_decimales.
                                        if (traslado.Base > 0)
                                        {
                                            w.WriteStartAttribute("Base");
                                            w.WriteString(traslado.Base.ToString(n_decimales).Replace(",", ""));
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteStartAttribute("Impuesto");
                                        // Impuesto and TipoFactor are always written and must be
                                        // non-null.
                                        w.WriteString(traslado.Impuesto.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("TipoFactor");
                                        w.WriteString(traslado.TipoFactor.Trim());
                                        w.WriteEndAttribute();

                                        // TasaOCuota is skipped only when the factor is exactly
                                        // "Exento" (case-sensitive here) and the rate is not
                                        // positive. Every other case writes it with six decimals,
                                        // so 0.16 prints "0.160000".
                                        if (traslado.TasaOCuota > 0 || traslado.TipoFactor != "Exento")
                                        {
                                            w.WriteStartAttribute("TasaOCuota");
                                            w.WriteString(traslado.TasaOCuota.ToString("N6").Trim());
                                            w.WriteEndAttribute();
                                        }

                                        // Importe requires the factor not to be Exento, ignoring
                                        // case, and either a positive amount or a factor of
                                        // exactly "Tasa". Tasa with Importe 0 writes "0.00" under
                                        // N2. Cuota with Importe 0 writes nothing. Exento never
                                        // writes it.
                                        if ((traslado.Importe > 0 || traslado.TipoFactor == "Tasa") && String.Compare(traslado.TipoFactor, "Exento", true) != 0)
                                        {
                                            w.WriteStartAttribute("Importe");
                                            w.WriteString(traslado.Importe.ToString(n_decimales).Replace(",", ""));
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteEndElement();
                                    }
                                    // Closes cfdi:Traslados after all transfers of this concept.
                                    w.WriteEndElement();
                                }

                                if (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0)
                                {
                                    w.WriteStartElement("cfdi:Retenciones");

                                    // Each concept withholding always carries Base, Impuesto,
                                    // TipoFactor, TasaOCuota and Importe, with no zero or Exento
                                    // checks.
                                    foreach (Retencion retencion in concepto.Impuestos.Retenciones.Retencion)
                                    {
                                        w.WriteStartElement("cfdi:Retencion");

                                        w.WriteStartAttribute("Base");
                                        w.WriteString(retencion.Base.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Impuesto");
                                        w.WriteString(retencion.Impuesto.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("TipoFactor");
                                        w.WriteString(retencion.TipoFactor.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("TasaOCuota");
                                        // The rate uses six decimals like the transfer rate, so
                                        // 0.106667 prints "0.106667".
                                        w.WriteString(retencion.TasaOCuota.ToString("N6").Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Importe");
                                        w.WriteString(retencion.Importe.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }
                                // Closes the concept's cfdi:Impuestos. Customs, property-account
                                // and complement children follow, so tax data always precedes them
                                // inside a concept.
                                w.WriteEndElement();
                            }
                        }
                    }

                    // Informacion Aduanera
                    if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                    {
                        // Each customs entry becomes its own cfdi:InformacionAduanera element
                        // directly under cfdi:Concepto, with no wrapper. NumeroPedimento is
                        // written untrimmed and must be non-null.
                        foreach (InformacionAduanera infoAduanera in concepto.InformacionAduanera)
                        {
                            w.WriteStartElement("cfdi:InformacionAduanera");

                            w.WriteStartAttribute("NumeroPedimento");
                            w.WriteString(infoAduanera.NumeroPedimento);
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }
                    }

                    // Cuenta Predial.
                    if (concepto.CuentaPredial != null)
                    {
                        // Written when CuentaPredial is set. Its Numero is then required and
                        // trimmed.
                        w.WriteStartElement("cfdi:CuentaPredial");

                        w.WriteStartAttribute("Numero");
                        w.WriteString(concepto.CuentaPredial.Numero.Trim());
                        w.WriteEndAttribute();
                        w.WriteEndElement();
                    }

                    // Complemento del Concepto
                    if (concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        // Opens cfdi:ComplementoConcepto only for PorCuentadeTerceros, the only
                        // concept complement this method writes. It closes after the third-party
                        // element is done.
                        w.WriteStartElement("cfdi:ComplementoConcepto");
                        if (concepto.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            // The terceros elements and attributes use lowercase attribute names.
                            w.WriteStartElement("terceros:PorCuentadeTerceros");
                            // Each of version, rfc and nombre is written only when its trimmed
                            // text is non-empty, so a value of only spaces is skipped. Trim is
                            // called before the empty test, so the property itself must not be
                            // null.
                            if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.Version.Trim()))
                            {
                                w.WriteStartAttribute("version");
                                w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()))
                            {
                                w.WriteStartAttribute("rfc");
                                w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()))
                            {
                                w.WriteStartAttribute("nombre");
                                w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                w.WriteEndAttribute();
                            }

                            // Informacion Fiscal Tercero
                            if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                            {
                                // Optional third-party fiscal address. Each of the following
                                // attributes is written only when its trimmed value is non-empty,
                                // and each property must be non-null because it is trimmed before
                                // testing.
                                w.WriteStartElement("terceros:InformacionFiscalTercero ");

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()))
                                {
                                    w.WriteStartAttribute("calle");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()))
                                {
                                    w.WriteStartAttribute("noExterior");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()))
                                {
                                    w.WriteStartAttribute("noInterior");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()))
                                {
                                    w.WriteStartAttribute("colonia");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()))
                                {
                                    w.WriteStartAttribute("localidad");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()))
                                {
                                    w.WriteStartAttribute("referencia");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()))
                                {
                                    w.WriteStartAttribute("municipio");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()))
                                {
                                    w.WriteStartAttribute("estado");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()))
                                {
                                    w.WriteStartAttribute("pais");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()))
                                {
                                    w.WriteStartAttribute("codigoPostal");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                    w.WriteEndAttribute();
                                }

                                // Closes the fiscal address element before any customs or part
                                // data.
                                w.WriteEndElement();
                            }

                            // Informacion Aduanera
                            if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                            {
                                // A single customs record for the third party. The number and
                                // customs office are skipped when null or empty.
                                w.WriteStartElement("terceros:InformacionAduanera");

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                {
                                    w.WriteStartAttribute("numero");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                    w.WriteEndAttribute();
                                }

                                // fecha is skipped when it holds DateTime.MinValue, the value of
                                // an unset DateTime. Otherwise it is written as yyyy-MM-dd with no
                                // time part.
                                if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                {
                                    w.WriteStartAttribute("fecha");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                {
                                    w.WriteStartAttribute("aduana");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteEndElement();
                            }

                            // Parte
                            if (concepto.ComplementoConcepto.PorCuentadeTerceros.Parte != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                            {
                                // Each part becomes a terceros:Parte directly under
                                // PorCuentadeTerceros. The cantidad attribute is always written
                                // with six decimals, so 2 prints "2.000000".
                                foreach (Entities.Complementos.PagoTerceros.CLS_Parte parte in concepto.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                {
                                    w.WriteStartElement("terceros:Parte");

                                    w.WriteStartAttribute("cantidad");
                                    w.WriteString(parte.Cantidad.ToString("N6").Replace(",", ""));
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(parte.Unidad))
                                    {
                                        w.WriteStartAttribute("unidad");
                                        w.WriteString(parte.Unidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(parte.NoIdentificacion))
                                    {
                                        w.WriteStartAttribute("noIdentificacion");
                                        w.WriteString(parte.NoIdentificacion.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // descripcion is written as given, without trimming, unlike
                                    // the other part strings.
                                    if (!string.IsNullOrEmpty(parte.Descripcion))
                                    {
                                        w.WriteStartAttribute("descripcion");
                                        w.WriteString(parte.Descripcion);
                                        w.WriteEndAttribute();
                                    }

                                    // valorUnitario and importe appear only when positive and use
                                    // n_decimales, so 99.5 under N2 prints "99.50".
                                    if (parte.ValorUnitario > 0)
                                    {
                                        w.WriteStartAttribute("valorUnitario");
                                        w.WriteString(parte.ValorUnitario.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    if (parte.Importe > 0)
                                    {
                                        w.WriteStartAttribute("importe");
                                        w.WriteString(parte.Importe.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    // Informacion Aduanera Parte
                                    if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                    {
                                        foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera infoAduanera in parte.InformacionAduanera)
                                        {
                                            w.WriteStartElement("terceros:InformacionAduanera");

                                            if (!string.IsNullOrEmpty(infoAduanera.Numero))
                                            {
                                                w.WriteStartAttribute("numero");
                                                w.WriteString(infoAduanera.Numero.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            if (infoAduanera.Fecha != DateTime.MinValue)
                                            {
                                                w.WriteStartAttribute("fecha");
                                                w.WriteString(infoAduanera.Fecha.ToString("yyyy-MM-dd"));
                                                w.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(infoAduanera.Aduana))
                                            {
                                                w.WriteStartAttribute("aduana");
                                                w.WriteString(infoAduanera.Aduana.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            w.WriteEndElement();
                                        }
                                    }

                                    // Closes terceros:Parte; its customs children must all be
                                    // written before this call.
                                    w.WriteEndElement();
                                }
                            }

                            // Cuenta Predial
                            if (concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                            {
                                w.WriteStartElement("terceros:CuentaPredial");

                                if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                {
                                    w.WriteStartAttribute("numero");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteEndElement();
                            }

                            // Impuestos
                            if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                            {
                                // terceros:Impuestos is opened whenever Impuestos is set, even if
                                // both lists are null or empty, in which case it has no children.
                                // Here Retenciones come before Traslados.
                                w.WriteStartElement("terceros:Impuestos");

                                // Retenciones
                                if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                {
                                    w.WriteStartElement("terceros:Retenciones");

                                    foreach (Entities.Complementos.PagoTerceros.CLS_Retencion retencion in concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                    {
                                        w.WriteStartElement("terceros:Retencion");

                                        w.WriteStartAttribute("impuesto");
                                        // The impuesto attribute is the name of the
                                        // enumImpuestoRetencion member matching
                                        // retencion.Impuesto, not its numeric value. Enum.GetName
                                        // returns null for a value with no named member, and the
                                        // Trim then throws.
                                        w.WriteString(System.Enum.GetName(typeof(enumImpuestoRetencion), retencion.Impuesto).Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("importe");
                                        // The withheld amount uses n_decimales like the other
                                        // third-party amounts.
                                        w.WriteString(retencion.Importe.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }

                                // Traslados
                                if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                {
                                    w.WriteStartElement("terceros:Traslados");

                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado traslado in concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                    {
                                        w.WriteStartElement("terceros:Traslado");

                                        w.WriteStartAttribute("impuesto");
                                        // Third-party transfer tax names are plain strings,
                                        // trimmed and required.
                                        w.WriteString(traslado.Impuesto.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("tasa");
                                        // tasa uses the document's n_decimales rather than the six
                                        // places used for cfdi rates, so 0.16 under N2 prints
                                        // "0.16" and under N0 prints "0".
                                        w.WriteString(traslado.Tasa.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("importe");
                                        w.WriteString(traslado.Importe.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }

                                // Closes terceros:Impuestos.
                                w.WriteEndElement();
                            }

                            // Closes terceros:PorCuentadeTerceros; the next call closes
                            // cfdi:ComplementoConcepto.
                            w.WriteEndElement();
                        }
                        w.WriteEndElement();
                    }

                    // Parte
                    if (concepto.Parte != null && concepto.Parte.Count > 0)
                    {
                        // Parts are written as cfdi:Parte after the concept complement.
                        // ClaveProdServ is required and trimmed, and NoIdentificacion and Unidad
                        // are optional.
                        foreach (Parte parte in concepto.Parte)
                        {
                            w.WriteStartElement("cfdi:Parte");

                            w.WriteStartAttribute("ClaveProdServ");
                            w.WriteString(parte.ClaveProdServ.Trim());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(parte.NoIdentificacion))
                            {
                                w.WriteStartAttribute("NoIdentificacion");
                                w.WriteString(parte.NoIdentificacion.Trim());
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("Cantidad");
                            // Part quantity always uses six decimals, with no payment or payroll
                            // switch, so 3 prints "3.000000".
                            w.WriteString(parte.Cantidad.ToString("N6").Replace(",", ""));
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(parte.Unidad))
                            {
                                w.WriteStartAttribute("Unidad");
                                w.WriteString(parte.Unidad.Trim());
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("Descripcion");
                            // Descripcion is required for a part and written untrimmed.
                            w.WriteString(parte.Descripcion);
                            w.WriteEndAttribute();

                            // ValorUnitario and Importe are optional for a part and appear only
                            // when positive, using n_decimales.
                            if (parte.ValorUnitario > 0)
                            {
                                w.WriteStartAttribute("ValorUnitario");
                                w.WriteString(parte.ValorUnitario.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            if (parte.Importe > 0)
                            {
                                w.WriteStartAttribute("Importe");
                                w.WriteString(parte.Importe.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            // Informacion Aduanera
                            if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                            {
                                // Each customs entry of the part becomes a
                                // cfdi:InformacionAduanera child of cfdi:Parte, with
                                // NumeroPedimento untrimmed.
                                foreach (InformacionAduanera infoAduanera in parte.InformacionAduanera)
                                {
                                    w.WriteStartElement("cfdi:InformacionAduanera");

                                    w.WriteStartAttribute("NumeroPedimento");
                                    w.WriteString(infoAduanera.NumeroPedimento);
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                            }

                            // Closes cfdi:Parte after its customs children.
                            w.WriteEndElement();
                        }
                    }

                    // Closes cfdi:Concepto. Every child of the concept (taxes, customs, property
                    // account, complement, parts) must be written before this point.
                    w.WriteEndElement();
                }

                // Closes cfdi:Conceptos. Document-level taxes and the complement follow as
                // siblings.
                w.WriteEndElement();

                // Si el comprobante no es de traslado, pagos ni nómina se contabilizan los impuestos.
                if (String.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && String.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    // Document-level taxes need a non-null Impuestos and at least one withholding
                    // or transfer. Unlike the concept block, both inner lists are null-checked
                    // before counting in this test.
                    if (comprobante.Impuestos != null)
                    {
                        if ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) ||
                                (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))
                        {
                            w.WriteStartElement("cfdi:Impuestos");

                            // TotalImpuestosRetenidos is omitted when zero or negative, even if
                            // withholding entries exist.
                            if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                            {
                                w.WriteStartAttribute("TotalImpuestosRetenidos");
                                w.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            // TotalImpuestosTrasladados is written whenever transfer entries
                            // exist, even for a zero total, which prints "0.00" under N2. The
                            // value comes from the entity property TotalImpuestosTraslados.
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                w.WriteStartAttribute("TotalImpuestosTrasladados");
                                w.WriteString(comprobante.Impuestos.TotalImpuestosTraslados.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            // Document-level Retenciones precede Traslados, the reverse of the
                            // per-concept order. Each withholding carries only Impuesto and
                            // Importe.
                            if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                w.WriteStartElement("cfdi:Retenciones");

                                foreach (Retencion retencion in comprobante.Impuestos.Retenciones.Retencion)
                                {
                                    w.WriteStartElement("cfdi:Retencion");
                                    w.WriteStartAttribute("Impuesto");
                                    w.WriteString(retencion.Impuesto.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Importe");
                                    w.WriteString(retencion.Importe.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                w.WriteStartElement("cfdi:Traslados");

                                foreach (Traslado traslado in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    // Document-level transfers carry no Base attribute, only
                                    // Impuesto, TipoFactor and, depending on the factor,
                                    // TasaOCuota and Importe.
                                    w.WriteStartElement("cfdi:Traslado");

                                    w.WriteStartAttribute("Impuesto");
                                    w.WriteString(traslado.Impuesto.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TipoFactor");
                                    w.WriteString(traslado.TipoFactor.Trim());
                                    w.WriteEndAttribute();

                                    // Similar to the concept rule but using != 0, so a negative
                                    // rate is also written. The only skip is a zero rate with a
                                    // factor of exactly "Exento". A rate of 0.08 prints
                                    // "0.080000".
                                    if (traslado.TasaOCuota != 0 || traslado.TipoFactor != "Exento")
                                    {
                                        w.WriteStartAttribute("TasaOCuota");
                                        w.WriteString(traslado.TasaOCuota.ToString("N6").Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // Importe is written for every factor other than Exento
                                    // (ignoring case), whatever the amount, so a zero amount
                                    // prints "0.00" under N2. This differs from the concept-level
                                    // rule, which also needs a positive amount or factor "Tasa".
                                    if (String.Compare(traslado.TipoFactor, "Exento", true) != 0)
                                    {
                                        w.WriteStartAttribute("Importe");
                                        w.WriteString(traslado.Importe.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            // Closes the document-level cfdi:Impuestos.
                            w.WriteEndElement();
                        }
                    }
                }

                // Complemento.
                if (comprobante.Complemento != null && (comprobante.Complemento.NominaEntity12 != null || comprobante.Complemento.ImpuestosLocales != null || (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0) || comprobante.Complemento.CartaPorte20 != null || (comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0) || (comprobante.Complemento.INEConstruccion != null && comprobante.Complemento.INEConstruccion.Count > 0) || comprobante.Complemento.NotariosPublicos != null || (comprobante.Complemento.ServiciosParciales != null && comprobante.Complemento.ServiciosParciales.Count > 0) || comprobante.Complemento.VehiculoUsado != null || (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)))
                {
                    // Children are written in a fixed order: local taxes, payroll, notarial, used
                    // vehicle, partial construction services, payments, foreign trade, INE, fiscal
                    // legends, and last whatever GeneraXml_CartaPorte20 adds.
                    w.WriteStartElement("cfdi:Complemento");

                    // Impuestos Locales
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        w.WriteStartElement("implocal:ImpuestosLocales");

                        w.WriteStartAttribute("version");
                        // version is required and trimmed.
                        w.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                        w.WriteEndAttribute();

                        // Both totals are nullable decimals, written only when they have a value
                        // and always with two decimals, regardless of CantidadDecimales. For
                        // example 1500 prints "1,500.00" and becomes "1500.00".
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                        {
                            w.WriteStartAttribute("TotaldeRetenciones");
                            w.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                            w.WriteEndAttribute();
                        }

                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                        {
                            w.WriteStartAttribute("TotaldeTraslados");
                            w.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                            w.WriteEndAttribute();
                        }

                        // RetencionesLocales must not be null. Each entry becomes its own
                        // implocal:RetencionesLocales element, with no wrapper around them.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            foreach (RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                w.WriteStartElement("implocal:RetencionesLocales");

                                w.WriteStartAttribute("ImpLocRetenido");
                                w.WriteString(retencion.ImpLocRetenido.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TasadeRetencion");
                                // Local rates and amounts always use two decimals, so a rate of 3
                                // prints "3.00".
                                w.WriteString(retencion.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("Importe");
                                w.WriteString(retencion.Importe.ToString("N2").Replace(",", "").Trim());
                                w.WriteEndAttribute();

                                w.WriteEndElement();
                            }
                        }

                        // TrasladosLocales must also be non-null and follows the same
                        // one-element-per-entry pattern, with two-decimal rate and amount.
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (TrasladoLocalEntity traslado in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                w.WriteStartElement("implocal:TrasladosLocales");

                                w.WriteStartAttribute("ImpLocTrasladado");
                                w.WriteString(traslado.ImpLocTrasladado.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TasadeTraslado");
                                w.WriteString(traslado.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("Importe");
                                w.WriteString(traslado.Importe.ToString("N2").Replace(",", "").Trim());
                                w.WriteEndAttribute();

                                w.WriteEndElement();
                            }
                        }

                        // Closes implocal:ImpuestosLocales.
                        w.WriteEndElement();
                    }

                    if (comprobante.Complemento.NominaEntity12 != null)
                    {
                        // One nomina12:Nomina per list entry. An empty list writes nothing here,
                        // although the nomina12 prefix is still declared on the root.
                        foreach (var item in comprobante.Complemento.NominaEntity12)
                        {
                            var nomina = item;
                            w.WriteStartElement("nomina12:Nomina");

                            w.WriteStartAttribute("Version");
                            // Version and TipoNomina are required and trimmed.
                            w.WriteString(nomina.Version.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("TipoNomina");
                            w.WriteString(nomina.TipoNomina.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("FechaPago");
                            // All three payroll dates use yyyy-MM-dd with no time part.
                            w.WriteString(nomina.FechaPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("FechaInicialPago");
                            w.WriteString(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("FechaFinalPago");
                            w.WriteString(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("NumDiasPagados");
                            // Days paid always get three decimals, so 15 prints "15.000" and 7.5
                            // prints "7.500".
                            w.WriteString(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));
                            w.WriteEndAttribute();

                            // TotalPercepciones and TotalDeducciones are omitted when zero. A
                            // negative value is still written.
                            if (nomina.TotalPercepciones != 0)
                            {
                                w.WriteStartAttribute("TotalPercepciones");
                                w.WriteString(nomina.TotalPercepciones.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            if (nomina.TotalDeducciones != 0)
                            {
                                w.WriteStartAttribute("TotalDeducciones");
                                w.WriteString(nomina.TotalDeducciones.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            // TotalOtrosPagos needs at least one OtrosPagos entry. A non-zero
                            // total is always written. A zero total is written, as "0.00" under
                            // N2, only when the list has exactly one entry with TipoOtroPago
                            // "002". Any other zero case omits it.
                            if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                            {
                                if (nomina.TotalOtrosPagos != 0)
                                {
                                    w.WriteStartAttribute("TotalOtrosPagos");
                                    w.WriteString(nomina.TotalOtrosPagos.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }
                                else
                                {
                                    if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == 0)
                                    {
                                        w.WriteStartAttribute("TotalOtrosPagos");
                                        w.WriteString(nomina.TotalOtrosPagos.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }
                                }
                            }

                            if (nomina.Emisor != null)
                            {
                                // Payroll Emisor; Curp, RegistroPatronal and RfcPatronOrigen are
                                // each optional and written untrimmed.
                                w.WriteStartElement("nomina12:Emisor");
                                if (!string.IsNullOrEmpty(nomina.Emisor.Curp))
                                {
                                    w.WriteStartAttribute("Curp");
                                    w.WriteString(nomina.Emisor.Curp);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                                {
                                    w.WriteStartAttribute("RegistroPatronal");
                                    w.WriteString(nomina.Emisor.RegistroPatronal);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                                {
                                    w.WriteStartAttribute("RfcPatronOrigen");
                                    w.WriteString(nomina.Emisor.RfcPatronOrigen);
                                    w.WriteEndAttribute();
                                }

                                // EntidadSNCF is a child element, so it comes after all of
                                // Emisor's attributes. When it exists, OrigenRecurso (trimmed) and
                                // MontoRecursoPropio (n_decimales) are both written.
                                if (nomina.Emisor.EntidadSNCF != null)
                                {
                                    w.WriteStartElement("nomina12:EntidadSNCF");
                                    w.WriteStartAttribute("OrigenRecurso");
                                    w.WriteString(nomina.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("MontoRecursoPropio");
                                    w.WriteString(nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                    w.WriteEndElement();
                                }

                                // Closes nomina12:Emisor.
                                w.WriteEndElement();
                            }

                            if (nomina.Receptor != null)
                            {
                                // Payroll Receptor. Optional strings are skipped when null or
                                // empty. TipoContrato, NumEmpleado and PeriodicidadPago are always
                                // written untrimmed, while TipoRegimen and ClaveEntFed are trimmed
                                // and must be non-null.
                                w.WriteStartElement("nomina12:Receptor");

                                if (!string.IsNullOrEmpty(nomina.Receptor.Curp))
                                {
                                    w.WriteStartAttribute("Curp");
                                    w.WriteString(nomina.Receptor.Curp.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                                {
                                    w.WriteStartAttribute("NumSeguridadSocial");
                                    w.WriteString(nomina.Receptor.NumSeguridadSocial.Trim());
                                    w.WriteEndAttribute();
                                }

                                // An unset start date, DateTime.MinValue, omits the attribute; any
                                // other date is written as yyyy-MM-dd.
                                if (nomina.Receptor.FechaInicioRelLaboral != DateTime.MinValue)
                                {
                                    w.WriteStartAttribute("FechaInicioRelLaboral");
                                    w.WriteString(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                    w.WriteEndAttribute();
                                }

                                // Antigüedad is copied as trimmed text; its content is not checked
                                // here.
                                if (!string.IsNullOrEmpty(nomina.Receptor.Antigüedad))
                                {
                                    w.WriteStartAttribute("Antigüedad");
                                    w.WriteString(nomina.Receptor.Antigüedad.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteStartAttribute("TipoContrato");
                                // TipoContrato is always written as given, with no trim or empty
                                // check.
                                w.WriteString(nomina.Receptor.TipoContrato);
                                w.WriteEndAttribute();

                                // Sindicalizado, Departamento and Puesto are optional and
                                // untrimmed; TipoJornada, RiesgoPuesto, Banco and CuentaBancaria
                                // are optional and trimmed.
                                if (!string.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                                {
                                    w.WriteStartAttribute("Sindicalizado");
                                    w.WriteString(nomina.Receptor.Sindicalizado);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                                {
                                    w.WriteStartAttribute("TipoJornada");
                                    w.WriteString(nomina.Receptor.TipoJornada.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteStartAttribute("TipoRegimen");
                                w.WriteString(nomina.Receptor.TipoRegimen.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("NumEmpleado");
                                w.WriteString(nomina.Receptor.NumEmpleado);
                                w.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(nomina.Receptor.Departamento))
                                {
                                    w.WriteStartAttribute("Departamento");
                                    w.WriteString(nomina.Receptor.Departamento);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Receptor.Puesto))
                                {
                                    w.WriteStartAttribute("Puesto");
                                    w.WriteString(nomina.Receptor.Puesto);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                                {
                                    w.WriteStartAttribute("RiesgoPuesto");
                                    w.WriteString(nomina.Receptor.RiesgoPuesto.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteStartAttribute("PeriodicidadPago");
                                w.WriteString(nomina.Receptor.PeriodicidadPago);
                                w.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(nomina.Receptor.Banco))
                                {
                                    w.WriteStartAttribute("Banco");
                                    w.WriteString(nomina.Receptor.Banco.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                                {
                                    w.WriteStartAttribute("CuentaBancaria");
                                    w.WriteString(nomina.Receptor.CuentaBancaria.Trim());
                                    w.WriteEndAttribute();
                                }

                                // Salary attributes are omitted when zero and otherwise use
                                // n_decimales, so 350.75 under N2 prints "350.75".
                                if (nomina.Receptor.SalarioBaseCotApor != 0)
                                {
                                    w.WriteStartAttribute("SalarioBaseCotApor");
                                    w.WriteString(nomina.Receptor.SalarioBaseCotApor.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                                {
                                    w.WriteStartAttribute("SalarioDiarioIntegrado");
                                    w.WriteString(nomina.Receptor.SalarioDiarioIntegrado.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                w.WriteStartAttribute("ClaveEntFed");
                                w.WriteString(nomina.Receptor.ClaveEntFed.Trim());
                                w.WriteEndAttribute();

                                // SubContratacion children come after every Receptor attribute,
                                // one element per entry. RfcLabora is trimmed and required, and
                                // PorcentajeTiempo uses n_decimales, so 50 under N2 prints
                                // "50.00".
                                if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0)
                                {
                                    // Each subcontracting entry is an element of its own.
                                    foreach (var subContratacion in nomina.Receptor.SubContrataciones)
                                    {
                                        w.WriteStartElement("nomina12:SubContratacion");

                                        w.WriteStartAttribute("RfcLabora");
                                        w.WriteString(subContratacion.RfcLabora.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("PorcentajeTiempo");
                                        w.WriteString(subContratacion.PorcentajeTiempo.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }
                                }

                                // Closes nomina12:Receptor.
                                w.WriteEndElement();
                            }

                            // Percepciones is written only when its inner list has entries; that
                            // list is read without a null check once Percepciones is set. The
                            // three specific totals are omitted when zero, while TotalGravado and
                            // TotalExento are always written.
                            if (nomina.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                            {
                                w.WriteStartElement("nomina12:Percepciones");

                                if (nomina.Percepciones.TotalSueldos != 0)
                                {
                                    w.WriteStartAttribute("TotalSueldos");
                                    w.WriteString(nomina.Percepciones.TotalSueldos.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                                {
                                    w.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                    w.WriteString(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                                {
                                    w.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                    w.WriteString(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                // TotalGravado and TotalExento are always present, even as "0.00"
                                // under N2.
                                w.WriteStartAttribute("TotalGravado");
                                w.WriteString(nomina.Percepciones.TotalGravado.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TotalExento");
                                w.WriteString(nomina.Percepciones.TotalExento.ToString(n_decimales).Replace(",", ""));
                                w.WriteEndAttribute();

                                // Each perception writes TipoPercepcion via ToString, then Clave
                                // and Concepto untrimmed, and both gravado and exento amounts
                                // under n_decimales even when zero.
                                foreach (var percepcion in nomina.Percepciones.Percepciones)
                                {
                                    w.WriteStartElement("nomina12:Percepcion");

                                    w.WriteStartAttribute("TipoPercepcion");
                                    w.WriteString(percepcion.TipoPercepcion.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Clave");
                                    w.WriteString(percepcion.Clave);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Concepto");
                                    w.WriteString(percepcion.Concepto);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("ImporteGravado");
                                    w.WriteString(percepcion.ImporteGravado.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("ImporteExento");
                                    w.WriteString(percepcion.ImporteExento.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    // AccionesOTitulos is a child of the perception, written when
                                    // present with both values under n_decimales.
                                    if (percepcion.AccionesOTitulos != null)
                                    {
                                        w.WriteStartElement("nomina12:AccionesOTitulos");
                                        
                                        w.WriteStartAttribute("ValorMercado");
                                        w.WriteString(percepcion.AccionesOTitulos.ValorMercado.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("PrecioAlOtorgarse");
                                        w.WriteString(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                        w.WriteEndElement();
                                    }

                                    if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                    {
                                        // One nomina12:HorasExtra per entry. Dias and HorasExtra
                                        // use plain ToString, TipoHoras is written as given, and
                                        // ImportePagado uses n_decimales.
                                        foreach (var hrsExtra in percepcion.HorasExtra)
                                        {
                                            w.WriteStartElement("nomina12:HorasExtra");

                                            w.WriteStartAttribute("Dias");
                                            w.WriteString(hrsExtra.Dias.ToString());
                                            w.WriteEndAttribute();

                                            w.WriteStartAttribute("TipoHoras");
                                            w.WriteString(hrsExtra.TipoHoras);
                                            w.WriteEndAttribute();

                                            w.WriteStartAttribute("HorasExtra");
                                            w.WriteString(hrsExtra.HorasExtra.ToString());
                                            w.WriteEndAttribute();

                                            w.WriteStartAttribute("ImportePagado");
                                            w.WriteString(hrsExtra.ImportePagado.ToString(n_decimales).Replace(",", ""));
                                            w.WriteEndAttribute();

                                            w.WriteEndElement();
                                        }
                                    }

                                    // Closes nomina12:Percepcion; the retirement and severance
                                    // elements come after all perceptions.
                                    w.WriteEndElement();
                                }

                                // Retirement and severance details are children of
                                // nomina12:Percepciones, after every perception element.
                                if (nomina.Percepciones.JubilacionPensionRetiro != null)
                                {
                                    w.WriteStartElement("nomina12:JubilacionPensionRetiro");

                                    // TotalUnaExhibicion, TotalParcialidad and MontoDiario are
                                    // each omitted when zero. IngresoAcumulable and
                                    // IngresoNoAcumulable are always written.
                                    if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                    {
                                        w.WriteStartAttribute("TotalUnaExhibicion");
                                        w.WriteString(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                    {
                                        w.WriteStartAttribute("TotalParcialidad");
                                        w.WriteString(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                    {
                                        w.WriteStartAttribute("MontoDiario");
                                        w.WriteString(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("IngresoAcumulable");
                                    w.WriteString(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("IngresoNoAcumulable");
                                    w.WriteString(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                if (nomina.Percepciones.SeparacionIndemnizacion != null)
                                {
                                    // All five severance attributes are written whenever the
                                    // object exists; the amounts use n_decimales.
                                    w.WriteStartElement("nomina12:SeparacionIndemnizacion");

                                    w.WriteStartAttribute("TotalPagado");
                                    w.WriteString(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("NumAñosServicio");
                                    // Years of service use plain ToString rather than a
                                    // fixed-decimal pattern.
                                    w.WriteString(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("UltimoSueldoMensOrd");
                                    w.WriteString(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("IngresoAcumulable");
                                    w.WriteString(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("IngresoNoAcumulable");
                                    w.WriteString(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                // Closes nomina12:Percepciones.
                                w.WriteEndElement();
                            }

                            // Deducciones, like Percepciones, needs a non-empty inner list.
                            // TotalOtrasDeducciones and TotalImpuestosRetenidos are each omitted
                            // when zero.
                            if (nomina.Deducciones != null && nomina.Deducciones.Deducciones.Count > 0)
                            {
                                w.WriteStartElement("nomina12:Deducciones");
                                
                                if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                                {
                                    w.WriteStartAttribute("TotalOtrasDeducciones");
                                    w.WriteString(nomina.Deducciones.TotalOtrasDeducciones.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                                {
                                    w.WriteStartAttribute("TotalImpuestosRetenidos");
                                    w.WriteString(nomina.Deducciones.TotalImpuestosRetenidos.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();
                                }

                                // Each deduction writes TipoDeduccion via ToString, Clave and
                                // Concepto untrimmed, and Importe under n_decimales even when
                                // zero.
                                foreach (var deduccion in nomina.Deducciones.Deducciones)
                                {
                                    w.WriteStartElement("nomina12:Deduccion");
                                    w.WriteStartAttribute("TipoDeduccion");
                                    w.WriteString(deduccion.TipoDeduccion.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Clave");
                                    w.WriteString(deduccion.Clave);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Concepto");
                                    w.WriteString(deduccion.Concepto);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Importe");
                                    w.WriteString(deduccion.Importe.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            // Other payments sit in one nomina12:OtrosPagos wrapper. Each entry
                            // writes its four attributes, then optional SubsidioAlEmpleo and
                            // CompensacionSaldosAFavor children.
                            if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                            {
                                w.WriteStartElement("nomina12:OtrosPagos");
                                foreach (var otroPago in nomina.OtrosPagos)
                                {
                                    w.WriteStartElement("nomina12:OtroPago");
                                    w.WriteStartAttribute("TipoOtroPago");
                                    w.WriteString(otroPago.TipoOtroPago.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Clave");
                                    w.WriteString(otroPago.Clave.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Concepto");
                                    w.WriteString(otroPago.Concepto.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Importe");
                                    w.WriteString(otroPago.Importe.ToString(n_decimales).Replace(",", ""));
                                    w.WriteEndAttribute();

                                    if (otroPago.SubsidioAlEmpleo != null)
                                    {
                                        // SubsidioCausado uses n_decimales, so 0 under N2 prints
                                        // "0.00".
                                        w.WriteStartElement("nomina12:SubsidioAlEmpleo");
                                        w.WriteStartAttribute("SubsidioCausado");
                                        w.WriteString(otroPago.SubsidioAlEmpleo.SubsidioCausado.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                        w.WriteEndElement();
                                    }

                                    if (otroPago.CompensacionSaldosAFavor != null)
                                    {
                                        // SaldoAFavor and RemanenteSalFav use n_decimales; Año is
                                        // written with plain ToString.
                                        w.WriteStartElement("nomina12:CompensacionSaldosAFavor");
                                        w.WriteStartAttribute("SaldoAFavor");
                                        w.WriteString(otroPago.CompensacionSaldosAFavor.SaldoAFavor.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Año");
                                        w.WriteString(otroPago.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("RemanenteSalFav");
                                        w.WriteString(otroPago.CompensacionSaldosAFavor.RemanenteSalFav.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            // Disability entries are one element each inside
                            // nomina12:Incapacidades. DiasIncapacidad and TipoIncapacidad use
                            // plain ToString, and ImporteMonetario is omitted when zero.
                            if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                            {
                                w.WriteStartElement("nomina12:Incapacidades");
                                foreach (var incapacidad in nomina.Incapacidades)
                                {
                                    w.WriteStartElement("nomina12:Incapacidad");
                                    w.WriteStartAttribute("DiasIncapacidad");
                                    w.WriteString(incapacidad.DiasIncapacidad.ToString().Replace(",", ""));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TipoIncapacidad");
                                    w.WriteString(incapacidad.TipoIncapacidad.ToString());
                                    w.WriteEndAttribute();

                                    if (incapacidad.ImporteMonetario != 0)
                                    {
                                        w.WriteStartAttribute("ImporteMonetario");
                                        w.WriteString(incapacidad.ImporteMonetario.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }
                            // Closes nomina12:Nomina for this entry before the next list entry
                            // starts.
                            w.WriteEndElement();
                        }
                    }

                    // Notarios Publicos.
                    if (comprobante.Complemento.NotariosPublicos != null)
                    {
                        // Local alias for the notarial entity, used in the rest of this block.
                        var NotariosPublicos = comprobante.Complemento.NotariosPublicos;
                        w.WriteStartElement("notariospublicos:NotariosPublicos");

                        w.WriteStartAttribute("Version");
                        // Version is required and trimmed.
                        w.WriteString(NotariosPublicos.Version.Trim());
                        w.WriteEndAttribute();

                        // The DescInmuebles wrapper is always written when NotariosPublicos is
                        // set. It is left empty when the list is null or has no entries.
                        w.WriteStartElement("notariospublicos:DescInmuebles");
                        if (NotariosPublicos.DescInmuebles != null && NotariosPublicos.DescInmuebles.Count > 0)
                        {
                            foreach (var descInmueble in NotariosPublicos.DescInmuebles)
                            {
                                w.WriteStartElement("notariospublicos:DescInmueble");

                                // Every property address attribute is optional: skipped when null
                                // or empty and trimmed otherwise.
                                if (!string.IsNullOrEmpty(descInmueble.TipoInmueble))
                                {
                                    w.WriteStartAttribute("TipoInmueble");
                                    w.WriteString(descInmueble.TipoInmueble.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Calle))
                                {
                                    w.WriteStartAttribute("Calle");
                                    w.WriteString(descInmueble.Calle.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.NoExterior))
                                {
                                    w.WriteStartAttribute("NoExterior");
                                    w.WriteString(descInmueble.NoExterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.NoInterior))
                                {
                                    w.WriteStartAttribute("NoInterior");
                                    w.WriteString(descInmueble.NoInterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Colonia))
                                {
                                    w.WriteStartAttribute("Colonia");
                                    w.WriteString(descInmueble.Colonia.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Localidad))
                                {
                                    w.WriteStartAttribute("Localidad");
                                    w.WriteString(descInmueble.Localidad.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Referencia))
                                {
                                    w.WriteStartAttribute("Referencia");
                                    w.WriteString(descInmueble.Referencia.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Municipio))
                                {
                                    w.WriteStartAttribute("Municipio");
                                    w.WriteString(descInmueble.Municipio.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Estado))
                                {
                                    w.WriteStartAttribute("Estado");
                                    w.WriteString(descInmueble.Estado.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.Pais))
                                {
                                    w.WriteStartAttribute("Pais");
                                    w.WriteString(descInmueble.Pais.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(descInmueble.CodigoPostal))
                                {
                                    w.WriteStartAttribute("CodigoPostal");
                                    w.WriteString(descInmueble.CodigoPostal.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteEndElement();
                            }
                        }
                        // Closes notariospublicos:DescInmuebles.
                        w.WriteEndElement();
                        // DatosOeracion is the entity property as named; the element it produces
                        // is notariospublicos:DatosOperacion.
                        if (NotariosPublicos.DatosOeracion != null)
                        {
                            w.WriteStartElement("notariospublicos:DatosOperacion");

                            // Convert.ToString turns the value into text, and the attribute is
                            // written only if that text is non-empty. FechaInstNotarial
                            // (yyyy-MM-dd), MontoOperacion, Subtotal and IVA (n_decimales) are
                            // always written.
                            if (!string.IsNullOrEmpty(Convert.ToString(NotariosPublicos.DatosOeracion.NumInstrumentoNotarial)))
                            {
                                w.WriteStartAttribute("NumInstrumentoNotarial");
                                w.WriteString(Convert.ToString(NotariosPublicos.DatosOeracion.NumInstrumentoNotarial));
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("FechaInstNotarial");
                            w.WriteString(NotariosPublicos.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("MontoOperacion");
                            w.WriteString(NotariosPublicos.DatosOeracion.MontoOperacion.ToString(n_decimales).Replace(",", ""));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("Subtotal");
                            w.WriteString(NotariosPublicos.DatosOeracion.Subtotal.ToString(n_decimales).Replace(",", ""));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("IVA");
                            w.WriteString(NotariosPublicos.DatosOeracion.IVA.ToString(n_decimales).Replace(",", ""));
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }
                        if (NotariosPublicos.DatosNotario != null)
                        {
                            w.WriteStartElement("notariospublicos:DatosNotario");

                            // CURP, EntidadFederativa and Adscripcion are optional and untrimmed.
                            // NumNotaria uses the same Convert.ToString text test as
                            // NumInstrumentoNotarial.
                            if (!string.IsNullOrEmpty(NotariosPublicos.DatosNotario.CURP))
                            {
                                w.WriteStartAttribute("CURP");
                                w.WriteString(NotariosPublicos.DatosNotario.CURP);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(Convert.ToString(NotariosPublicos.DatosNotario.NumNotaria)))
                            {
                                w.WriteStartAttribute("NumNotaria");
                                w.WriteString(Convert.ToString(NotariosPublicos.DatosNotario.NumNotaria));
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(NotariosPublicos.DatosNotario.EntidadFederativa))
                            {
                                w.WriteStartAttribute("EntidadFederativa");
                                w.WriteString(NotariosPublicos.DatosNotario.EntidadFederativa);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(NotariosPublicos.DatosNotario.Adscripcion))
                            {
                                w.WriteStartAttribute("Adscripcion");
                                w.WriteString(NotariosPublicos.DatosNotario.Adscripcion);
                                w.WriteEndAttribute();
                            }

                            w.WriteEndElement();
                        }

                        if (NotariosPublicos.DatosEnajenante != null)
                        {
                            w.WriteStartElement("notariospublicos:DatosEnajenante");

                            // CoproSocConyugalE is always written for the seller. It takes the
                            // entity value when non-empty, otherwise the literal "No".
                            w.WriteStartAttribute("CoproSocConyugalE");
                            if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.CoproSocConyugalE))
                            {
                                w.WriteString(NotariosPublicos.DatosEnajenante.CoproSocConyugalE);
                            }
                            else
                            {
                                w.WriteString("No");
                            }
                            w.WriteEndAttribute();

                            // A single seller's identity is an optional child; each name, RFC and
                            // CURP attribute is skipped when empty and written untrimmed.
                            if (NotariosPublicos.DatosEnajenante.DatosUnEnajenante != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosUnEnajenante");

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.Nombre))
                                {
                                    w.WriteStartAttribute("Nombre");
                                    w.WriteString(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.Nombre);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                {
                                    w.WriteStartAttribute("ApellidoPaterno");
                                    w.WriteString(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                {
                                    w.WriteStartAttribute("ApellidoMaterno");
                                    w.WriteString(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.RFC))
                                {
                                    w.WriteStartAttribute("RFC");
                                    w.WriteString(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.RFC);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.CURP))
                                {
                                    w.WriteStartAttribute("CURP");
                                    w.WriteString(NotariosPublicos.DatosEnajenante.DatosUnEnajenante.CURP);
                                    w.WriteEndAttribute();
                                }

                                w.WriteEndElement();
                            }

                            // Co-owner sellers go inside a DatosEnajenantesCopSC wrapper that is
                            // written only when at least one entry exists.
                            if (NotariosPublicos.DatosEnajenante.DatosEnajenanteCopSC != null && NotariosPublicos.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                            {
                                w.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");
                                foreach (var copSC in NotariosPublicos.DatosEnajenante.DatosEnajenanteCopSC)
                                {
                                    w.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");

                                    if (!string.IsNullOrEmpty(copSC.Nombre))
                                    {
                                        w.WriteStartAttribute("Nombre");
                                        w.WriteString(copSC.Nombre);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.ApellidoPaterno))
                                    {
                                        w.WriteStartAttribute("ApellidoPaterno");
                                        w.WriteString(copSC.ApellidoPaterno);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.ApellidoMaterno))
                                    {
                                        w.WriteStartAttribute("ApellidoMaterno");
                                        w.WriteString(copSC.ApellidoMaterno);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.RFC))
                                    {
                                        w.WriteStartAttribute("RFC");
                                        w.WriteString(copSC.RFC);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.CURP))
                                    {
                                        w.WriteStartAttribute("CURP");
                                        w.WriteString(copSC.CURP);
                                        w.WriteEndAttribute();
                                    }

                                    // Porcentaje is formatted with n_decimales and the comma
                                    // removed, so 50 under N2 prints "50.00".
                                    if (!string.IsNullOrEmpty(copSC.Porcentaje.ToString(n_decimales).Replace(",", "")))
                                    {
                                        w.WriteStartAttribute("Porcentaje");
                                        w.WriteString(copSC.Porcentaje.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }
                            // Closes notariospublicos:DatosEnajenante after its optional children.
                            w.WriteEndElement();
                        }

                        if (NotariosPublicos.DatosAdquiriente != null)
                        {
                            w.WriteStartElement("notariospublicos:DatosAdquiriente");

                            // Unlike the seller block, the buyer's CoproSocConyugalE is omitted
                            // when empty rather than defaulting to "No".
                            if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.CoproSocConyugalE))
                            {
                                w.WriteStartAttribute("CoproSocConyugalE");
                                w.WriteString(NotariosPublicos.DatosAdquiriente.CoproSocConyugalE);
                                w.WriteEndAttribute();
                            }

                            if (NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosUnAdquiriente");

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                {
                                    w.WriteStartAttribute("Nombre");
                                    w.WriteString(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                {
                                    w.WriteStartAttribute("ApellidoPaterno");
                                    w.WriteString(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                {
                                    w.WriteStartAttribute("ApellidoMaterno");
                                    w.WriteString(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                {
                                    w.WriteStartAttribute("RFC");
                                    w.WriteString(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                {
                                    w.WriteStartAttribute("CURP");
                                    w.WriteString(NotariosPublicos.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                    w.WriteEndAttribute();
                                }

                                w.WriteEndElement();
                            }

                            // Co-owner buyers follow the same wrapper and attribute rules as
                            // co-owner sellers, including the n_decimales Porcentaje.
                            if (NotariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC != null && NotariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                            {
                                w.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");
                                foreach (var copSC in NotariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC)
                                {
                                    w.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");

                                    if (!string.IsNullOrEmpty(copSC.Nombre))
                                    {
                                        w.WriteStartAttribute("Nombre");
                                        w.WriteString(copSC.Nombre);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.ApellidoPaterno))
                                    {
                                        w.WriteStartAttribute("ApellidoPaterno");
                                        w.WriteString(copSC.ApellidoPaterno);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.ApellidoMaterno))
                                    {
                                        w.WriteStartAttribute("ApellidoMaterno");
                                        w.WriteString(copSC.ApellidoMaterno);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.RFC))
                                    {
                                        w.WriteStartAttribute("RFC");
                                        w.WriteString(copSC.RFC);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.CURP))
                                    {
                                        w.WriteStartAttribute("CURP");
                                        w.WriteString(copSC.CURP);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(copSC.Porcentaje.ToString(n_decimales).Replace(",", "")))
                                    {
                                        w.WriteStartAttribute("Porcentaje");
                                        w.WriteString(copSC.Porcentaje.ToString(n_decimales).Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }
                            w.WriteEndElement();
                        }
                        // Closes notariospublicos:NotariosPublicos.
                        w.WriteEndElement();
                    }

                    // Vehículo Usado.
                    if (comprobante.Complemento.VehiculoUsado != null)
                    {
                        // Used-vehicle complement. montoAdquisicion, montoEnajenacion and valor
                        // use n_decimales. claveVehicular, marca, tipo and modelo are always
                        // written untrimmed, while numeroMotor, numeroSerie and NIV appear only
                        // when non-empty.
                        var VehiculoUsado = comprobante.Complemento.VehiculoUsado;
                        w.WriteStartElement("vehiculousado:VehiculoUsado");

                        w.WriteStartAttribute("Version");
                        w.WriteString(VehiculoUsado.Version.Trim());
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("montoAdquisicion");
                        w.WriteString(VehiculoUsado.MontoAdquisicion.ToString(n_decimales).Replace(",", ""));
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("montoEnajenacion");
                        w.WriteString(VehiculoUsado.MontoEnajenacion.ToString(n_decimales).Replace(",", ""));
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("claveVehicular");
                        w.WriteString(VehiculoUsado.ClaveVehicular);
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("marca");
                        w.WriteString(VehiculoUsado.Marca);
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("tipo");
                        w.WriteString(VehiculoUsado.Tipo);
                        w.WriteEndAttribute();

                        w.WriteStartAttribute("modelo");
                        w.WriteString(VehiculoUsado.Modelo);
                        w.WriteEndAttribute();

                        if (!string.IsNullOrEmpty(VehiculoUsado.NumeroMotor))
                        {
                            w.WriteStartAttribute("numeroMotor");
                            w.WriteString(VehiculoUsado.NumeroMotor);
                            w.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(VehiculoUsado.NumeroSerie))
                        {
                            w.WriteStartAttribute("numeroSerie");
                            w.WriteString(VehiculoUsado.NumeroSerie);
                            w.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(VehiculoUsado.NIV))
                        {
                            w.WriteStartAttribute("NIV");
                            w.WriteString(VehiculoUsado.NIV);
                            w.WriteEndAttribute();
                        }

                        w.WriteStartAttribute("valor");
                        w.WriteString(VehiculoUsado.Valor.ToString(n_decimales).Replace(",", ""));
                        w.WriteEndAttribute();

                        // The customs child depends on AduanaNumero alone. Once that is non-empty,
                        // fecha is written as yyyy-MM-dd and aduana is added only when non-empty.
                        if (!string.IsNullOrEmpty(VehiculoUsado.AduanaNumero))
                        {
                            w.WriteStartElement("vehiculousado:InformacionAduanera");
                            w.WriteStartAttribute("numero");
                            w.WriteString(VehiculoUsado.AduanaNumero);
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("fecha");
                            w.WriteString(VehiculoUsado.AduanaFecha.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(VehiculoUsado.Aduana))
                            {
                                w.WriteStartAttribute("aduana");
                                w.WriteString(VehiculoUsado.Aduana);
                                w.WriteEndAttribute();
                            }
                            w.WriteEndElement();
                        }

                        // Closes vehiculousado:VehiculoUsado.
                        w.WriteEndElement();
                    }

                    // Servicios Parciales Construccion.
                    if (comprobante.Complemento.ServiciosParciales != null)
                    {
                        // One servicioparcial:parcialesconstruccion per entry, each with required
                        // Version and NumPerLicoAut, both trimmed.
                        foreach (var serviciosParciales in comprobante.Complemento.ServiciosParciales)
                        {
                            w.WriteStartElement("servicioparcial:parcialesconstruccion");

                            w.WriteStartAttribute("Version");
                            w.WriteString(serviciosParciales.Version.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("NumPerLicoAut");
                            w.WriteString(serviciosParciales.NumPerLicoAut.Trim());
                            w.WriteEndAttribute();

                            // The property address child is written when Inmueble is set. Calle,
                            // Municipio, Estado and CodigoPostal are then required and trimmed,
                            // and the other address parts are optional.
                            if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null && serviciosParciales.Inmueble != null)
                            {
                                w.WriteStartElement("servicioparcial:Inmueble");

                                w.WriteStartAttribute("Calle");
                                w.WriteString(serviciosParciales.Inmueble.Calle.Trim());
                                w.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.NoExterior))
                                {
                                    w.WriteStartAttribute("NoExterior");
                                    w.WriteString(serviciosParciales.Inmueble.NoExterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.NoInterior))
                                {
                                    w.WriteStartAttribute("NoInterior");
                                    w.WriteString(serviciosParciales.Inmueble.NoInterior.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Colonia))
                                {
                                    w.WriteStartAttribute("Colonia");
                                    w.WriteString(serviciosParciales.Inmueble.Colonia.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Localidad))
                                {
                                    w.WriteStartAttribute("Localidad");
                                    w.WriteString(serviciosParciales.Inmueble.Localidad.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(serviciosParciales.Inmueble.Referencia))
                                {
                                    w.WriteStartAttribute("Referencia");
                                    w.WriteString(serviciosParciales.Inmueble.Referencia.Trim());
                                    w.WriteEndAttribute();
                                }

                                w.WriteStartAttribute("Municipio");
                                w.WriteString(serviciosParciales.Inmueble.Municipio.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("Estado");
                                w.WriteString(serviciosParciales.Inmueble.Estado.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("CodigoPostal");
                                w.WriteString(serviciosParciales.Inmueble.CodigoPostal.Trim());
                                w.WriteEndAttribute();

                                w.WriteEndElement();
                            }

                            // Closes the parcialesconstruccion element for this entry.
                            w.WriteEndElement();
                        }
                    }

                    // Recepcion Pagos.
                    if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                    {
                        // pago10:Pagos wraps every payment. Its Version is optional in this code
                        // and skipped when empty.
                        w.WriteStartElement("pago10:Pagos");

                        if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        {
                            w.WriteStartAttribute("Version");
                            w.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                            w.WriteEndAttribute();
                        }

                        foreach (CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                        {
                            // Each payment's attributes are strings on the entity, each skipped
                            // when null or empty, so this code forces no payment attribute to
                            // appear.
                            w.WriteStartElement("pago10:Pago");

                            if (!string.IsNullOrEmpty(pago.FechaPago))
                            {
                                w.WriteStartAttribute("FechaPago");
                                w.WriteString(pago.FechaPago.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                            {
                                w.WriteStartAttribute("FormaDePagoP");
                                w.WriteString(pago.FormaDePagoP.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.MonedaP))
                            {
                                w.WriteStartAttribute("MonedaP");
                                w.WriteString(pago.MonedaP.Trim());
                                w.WriteEndAttribute();
                            }

                            // TipoCambioP and Monto are stored as text and parsed with
                            // Convert.ToDecimal under the current culture, then reformatted. The
                            // rate gets six decimals and the amount n_decimales, so "1" becomes
                            // "1.000000" and "1500" under N2 becomes "1500.00". Text that does not
                            // parse throws FormatException and aborts the whole document.
                            if (!string.IsNullOrEmpty(pago.TipoCambioP))
                            {
                                w.WriteStartAttribute("TipoCambioP");
                                w.WriteString(Convert.ToDecimal(pago.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.Monto))
                            {
                                w.WriteStartAttribute("Monto");
                                w.WriteString(Convert.ToDecimal(pago.Monto).ToString(n_decimales).Replace(",", "").Trim());
                                w.WriteEndAttribute();
                            }

                            // The bank, account, chain and seal fields that follow are copied as
                            // trimmed text with no parsing.
                            if (!string.IsNullOrEmpty(pago.NumOperacion))
                            {
                                w.WriteStartAttribute("NumOperacion");
                                w.WriteString(pago.NumOperacion.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                            {
                                w.WriteStartAttribute("RfcEmisorCtaOrd");
                                w.WriteString(pago.RfcEmisorCtaOrd.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                            {
                                w.WriteStartAttribute("NomBancoOrdExt");
                                w.WriteString(pago.NomBancoOrdExt.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                            {
                                w.WriteStartAttribute("CtaOrdenante");
                                w.WriteString(pago.CtaOrdenante.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                            {
                                w.WriteStartAttribute("RfcEmisorCtaBen");
                                w.WriteString(pago.RfcEmisorCtaBen.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                            {
                                w.WriteStartAttribute("CtaBeneficiario");
                                w.WriteString(pago.CtaBeneficiario.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.TipoCadPago))
                            {
                                w.WriteStartAttribute("TipoCadPago");
                                w.WriteString(pago.TipoCadPago.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.CertPago))
                            {
                                w.WriteStartAttribute("CertPago");
                                w.WriteString(pago.CertPago.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.CadPago))
                            {
                                w.WriteStartAttribute("CadPago");
                                w.WriteString(pago.CadPago.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pago.SelloPago))
                            {
                                w.WriteStartAttribute("SelloPago");
                                w.WriteString(pago.SelloPago.Trim());
                                w.WriteEndAttribute();
                            }
                            // Related documents follow all payment attributes, one
                            // pago10:DoctoRelacionado each, with no wrapper. A null list writes
                            // none.
                            if (pago.Documentos != null)
                            {
                                foreach (CLS_DoctoRelacionado doctors in pago.Documentos)
                                {
                                    w.WriteStartElement("pago10:DoctoRelacionado");

                                    if (!string.IsNullOrEmpty(doctors.IdDocumento))
                                    {
                                        w.WriteStartAttribute("IdDocumento");
                                        w.WriteString(doctors.IdDocumento.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.Serie))
                                    {
                                        w.WriteStartAttribute("Serie");
                                        w.WriteString(doctors.Serie.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.Folio))
                                    {
                                        w.WriteStartAttribute("Folio");
                                        w.WriteString(doctors.Folio.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.MonedaDR))
                                    {
                                        w.WriteStartAttribute("MonedaDR");
                                        w.WriteString(doctors.MonedaDR.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // TipoCambioDR is parsed and reformatted to six decimals like
                                    // TipoCambioP. The three balance amounts below are parsed and
                                    // reformatted with n_decimales, so "1000" under N2 becomes
                                    // "1000.00".
                                    if (!string.IsNullOrEmpty(doctors.TipoCambioDR))
                                    {
                                        w.WriteStartAttribute("TipoCambioDR");
                                        w.WriteString(Convert.ToDecimal(doctors.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.MetodoDePagoDR))
                                    {
                                        w.WriteStartAttribute("MetodoDePagoDR");
                                        w.WriteString(doctors.MetodoDePagoDR.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // NumParcialidad is copied as trimmed text, without parsing.
                                    if (!string.IsNullOrEmpty(doctors.NumParcialidad))
                                    {
                                        w.WriteStartAttribute("NumParcialidad");
                                        w.WriteString(doctors.NumParcialidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.ImpSaldoAnt))
                                    {
                                        w.WriteStartAttribute("ImpSaldoAnt");
                                        w.WriteString(Convert.ToDecimal(doctors.ImpSaldoAnt).ToString(n_decimales).Replace(",", "").Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.ImpPagado))
                                    {
                                        w.WriteStartAttribute("ImpPagado");
                                        w.WriteString(Convert.ToDecimal(doctors.ImpPagado).ToString(n_decimales).Replace(",", "").Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(doctors.ImpSaldoInsoluto))
                                    {
                                        w.WriteStartAttribute("ImpSaldoInsoluto");
                                        w.WriteString(Convert.ToDecimal(doctors.ImpSaldoInsoluto).ToString(n_decimales).Replace(",", "").Trim());
                                        w.WriteEndAttribute();
                                    }
                                    // Closes pago10:DoctoRelacionado.
                                    w.WriteEndElement();
                                }
                            }

                            // One pago10:Impuestos per entry. Unlike Monto, these totals and the
                            // tax rates and amounts below are written as the trimmed text given,
                            // with no number formatting.
                            if (pago.Impuestos != null)
                            {
                                foreach (CLS_Impuestos impuestos in pago.Impuestos)
                                {
                                    w.WriteStartElement("pago10:Impuestos");

                                    if (!string.IsNullOrEmpty(impuestos.TotalImpuestosRetenidos))
                                    {
                                        w.WriteStartAttribute("TotalImpuestosRetenidos"); 
                                        w.WriteString(impuestos.TotalImpuestosRetenidos.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(impuestos.TotalImpuestosTrasladados))
                                    {
                                        w.WriteStartAttribute("TotalImpuestosTrasladados"); 
                                        w.WriteString(impuestos.TotalImpuestosTrasladados.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // Withholdings are written before transfers inside each
                                    // pago10:Impuestos. Each wrapper appears only when its list
                                    // has entries.
                                    if (impuestos.Retenciones != null && impuestos.Retenciones.Count > 0)
                                    {
                                        w.WriteStartElement("pago10:Retenciones");
                                        foreach (CLS_Retencion retenciones in impuestos.Retenciones)
                                        {
                                            w.WriteStartElement("pago10:Retencion");

                                            if (!string.IsNullOrEmpty(retenciones.Impuesto))
                                            {
                                                w.WriteStartAttribute("Impuesto");
                                                w.WriteString(retenciones.Impuesto.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(retenciones.Importe))
                                            {
                                                w.WriteStartAttribute("Importe");
                                                w.WriteString(retenciones.Importe.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }

                                    // Each payment transfer writes Impuesto, TipoFactor,
                                    // TasaOCuota and Importe only when the corresponding string is
                                    // non-empty.
                                    if (impuestos.Traslados != null && impuestos.Traslados.Count > 0)
                                    {
                                        w.WriteStartElement("pago10:Traslados");
                                        foreach (CLS_Traslado traslados in impuestos.Traslados)
                                        {
                                            w.WriteStartElement("pago10:Traslado");

                                            if (!string.IsNullOrEmpty(traslados.Impuesto))
                                            {
                                                w.WriteStartAttribute("Impuesto");
                                                w.WriteString(traslados.Impuesto.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(traslados.TipoFactor))
                                            {
                                                w.WriteStartAttribute("TipoFactor");
                                                w.WriteString(traslados.TipoFactor.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(traslados.TasaOCuota))
                                            {
                                                w.WriteStartAttribute("TasaOCuota");
                                                w.WriteString(traslados.TasaOCuota.Trim());
                                                w.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(traslados.Importe))
                                            {
                                                w.WriteStartAttribute("Importe");
                                                w.WriteString(traslados.Importe.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                    // Closes pago10:Impuestos; 2430 then closes pago10:Pago.
                                    w.WriteEndElement();
                                }
                            }
                            w.WriteEndElement();
                        }
                        // Closes pago10:Pagos after all payments.
                        w.WriteEndElement();
                    }

                    // Comercio Exterior
                    if (comprobante.Complemento.ComercioExterior != null)
                    {
                        // One cce11:ComercioExterior per entry. Version and TipoOperacion are
                        // required and trimmed, and the other header strings are optional.
                        foreach (var item in comprobante.Complemento.ComercioExterior)
                        {
                            w.WriteStartElement("cce11:ComercioExterior");

                            w.WriteStartAttribute("Version");
                            w.WriteString(item.Version.Trim());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(item.MotivoTraslado))
                            {
                                w.WriteStartAttribute("MotivoTraslado");
                                w.WriteString(item.MotivoTraslado.Trim());
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("TipoOperacion");
                            w.WriteString(item.TipoOperacion.Trim());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(item.ClaveDePedimento))
                            {
                                w.WriteStartAttribute("ClaveDePedimento");
                                w.WriteString(item.ClaveDePedimento.Trim());
                                w.WriteEndAttribute();
                            }

                            // CertificadoOrigen and Subdivision are written via ToString whenever
                            // they are not null.
                            if (item.CertificadoOrigen != null)
                            {
                                w.WriteStartAttribute("CertificadoOrigen");
                                w.WriteString(item.CertificadoOrigen.ToString());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.NumCertificadoOrigen))
                            {
                                w.WriteStartAttribute("NumCertificadoOrigen");
                                w.WriteString(item.NumCertificadoOrigen.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.NumeroExportadorConfiable))
                            {
                                w.WriteStartAttribute("NumeroExportadorConfiable");
                                w.WriteString(item.NumeroExportadorConfiable.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.Incoterm))
                            {
                                w.WriteStartAttribute("Incoterm");
                                w.WriteString(item.Incoterm.Trim());
                                w.WriteEndAttribute();
                            }

                            if (item.Subdivision != null)
                            {
                                w.WriteStartAttribute("Subdivision");
                                w.WriteString(item.Subdivision.ToString());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.Observaciones))
                            {
                                w.WriteStartAttribute("Observaciones");
                                w.WriteString(item.Observaciones.Trim());
                                w.WriteEndAttribute();
                            }

                            // TipoCambioUSD is omitted when zero and otherwise written with the
                            // decimal's own digits. TotalUSD always gets two decimals, so 2500
                            // prints "2,500.00" and becomes "2500.00".
                            if (item.TipoCambioUSD != 0)
                            {
                                w.WriteStartAttribute("TipoCambioUSD");
                                w.WriteString(item.TipoCambioUSD.ToString().Replace(",", ""));
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("TotalUSD");
                            w.WriteString(item.TotalUSD.ToString("N2").Replace(",", "").Trim());
                            w.WriteEndAttribute();

                            // The foreign-trade Emisor may hold only a Curp. Its Domicilio must be
                            // non-null, and the address is written when Calle is not the empty
                            // string; Estado, Pais and CodigoPostal are then required.
                            if (item.Emisor != null)
                            {
                                w.WriteStartElement("cce11:Emisor");

                                if (!string.IsNullOrEmpty(item.Emisor.Curp))
                                {
                                    w.WriteStartAttribute("Curp");
                                    w.WriteString(item.Emisor.Curp.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (item.Emisor.Domicilio.Calle != "")
                                {
                                    w.WriteStartElement("cce11:Domicilio");

                                    w.WriteStartAttribute("Calle");
                                    w.WriteString(item.Emisor.Domicilio.Calle.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.NumeroExterior))
                                    {
                                        w.WriteStartAttribute("NumeroExterior");
                                        w.WriteString(item.Emisor.Domicilio.NumeroExterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.NumeroInterior))
                                    {
                                        w.WriteStartAttribute("NumeroInterior");
                                        w.WriteString(item.Emisor.Domicilio.NumeroInterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.Colonia))
                                    {
                                        w.WriteStartAttribute("Colonia");
                                        w.WriteString(item.Emisor.Domicilio.Colonia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.Localidad))
                                    {
                                        w.WriteStartAttribute("Localidad");
                                        w.WriteString(item.Emisor.Domicilio.Localidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.Referencia))
                                    {
                                        w.WriteStartAttribute("Referencia");
                                        w.WriteString(item.Emisor.Domicilio.Referencia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Emisor.Domicilio.Municipio))
                                    {
                                        w.WriteStartAttribute("Municipio");
                                        w.WriteString(item.Emisor.Domicilio.Municipio.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("Estado");
                                    w.WriteString(item.Emisor.Domicilio.Estado.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Pais");
                                    w.WriteString(item.Emisor.Domicilio.Pais.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("CodigoPostal");
                                    w.WriteString(item.Emisor.Domicilio.CodigoPostal.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                                // Closes cce11:Emisor.
                                w.WriteEndElement();
                            }

                            // Propietario is written when set and its NumRegIdTrib is not the
                            // empty string. ResidenciaFiscal is then required and trimmed.
                            if (item.Propietario != null && item.Propietario.PropietarioNumRegIdTrib != "")
                            {
                                w.WriteStartElement("cce11:Propietario");

                                w.WriteStartAttribute("NumRegIdTrib");
                                w.WriteString(item.Propietario.PropietarioNumRegIdTrib.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("ResidenciaFiscal");
                                w.WriteString(item.Propietario.ResidenciaFiscal.Trim());
                                w.WriteEndAttribute();
                                
                                w.WriteEndElement();
                            }

                            // Receptor is written when it has a NumRegIdTrib or a street.
                            // Domicilio is read in that test, so it must be non-null whenever
                            // Receptor is set.
                            if (item.Receptor != null && (item.Receptor.NumRegIdTrib != "" || item.Receptor.Domicilio.Calle != ""))
                            {
                                w.WriteStartElement("cce11:Receptor");

                                if (!string.IsNullOrEmpty(item.Receptor.NumRegIdTrib))
                                {
                                    w.WriteStartAttribute("NumRegIdTrib");
                                    w.WriteString(item.Receptor.NumRegIdTrib.Trim());
                                    w.WriteEndAttribute();
                                }

                                // The receiver's address follows the same rules as the issuer's:
                                // optional parts skipped when empty, with Estado, Pais and
                                // CodigoPostal required.
                                if (item.Receptor.Domicilio.Calle != "")
                                {
                                    w.WriteStartElement("cce11:Domicilio");

                                    w.WriteStartAttribute("Calle");
                                    w.WriteString(item.Receptor.Domicilio.Calle.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.NumeroExterior))
                                    {
                                        w.WriteStartAttribute("NumeroExterior");
                                        w.WriteString(item.Receptor.Domicilio.NumeroExterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.NumeroInterior))
                                    {
                                        w.WriteStartAttribute("NumeroInterior");
                                        w.WriteString(item.Receptor.Domicilio.NumeroInterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.Colonia))
                                    {
                                        w.WriteStartAttribute("Colonia");
                                        w.WriteString(item.Receptor.Domicilio.Colonia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.Localidad))
                                    {
                                        w.WriteStartAttribute("Localidad");
                                        w.WriteString(item.Receptor.Domicilio.Localidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.Referencia))
                                    {
                                        w.WriteStartAttribute("Referencia");
                                        w.WriteString(item.Receptor.Domicilio.Referencia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Receptor.Domicilio.Municipio))
                                    {
                                        w.WriteStartAttribute("Municipio");
                                        w.WriteString(item.Receptor.Domicilio.Municipio.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("Estado");
                                    w.WriteString(item.Receptor.Domicilio.Estado.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Pais");
                                    w.WriteString(item.Receptor.Domicilio.Pais.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("CodigoPostal");
                                    w.WriteString(item.Receptor.Domicilio.CodigoPostal.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            // Destinatario is written when any of NumRegIdTrib, Rfc, Curp, Nombre
                            // or the street is not the empty string. Of these identity fields,
                            // NumRegIdTrib and Nombre are written as attributes, and Domicilio
                            // must be non-null.
                            if (item.Destinatario != null && ((item.Destinatario.NumRegIdTrib != "" || item.Destinatario.Rfc != "" || item.Destinatario.Curp != "" || item.Destinatario.Nombre != "") || item.Destinatario.Domicilio.Calle != ""))
                            {
                                w.WriteStartElement("cce11:Destinatario");

                                if (!string.IsNullOrEmpty(item.Destinatario.NumRegIdTrib))
                                {
                                    w.WriteStartAttribute("NumRegIdTrib");
                                    w.WriteString(item.Destinatario.NumRegIdTrib.Trim());
                                    w.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.Destinatario.Nombre))
                                {
                                    w.WriteStartAttribute("Nombre");
                                    w.WriteString(item.Destinatario.Nombre.Trim());
                                    w.WriteEndAttribute();
                                }

                                // The recipient's address uses the same required and optional
                                // parts as the issuer's and receiver's.
                                if (item.Destinatario.Domicilio.Calle != "")
                                {
                                    w.WriteStartElement("cce11:Domicilio");

                                    w.WriteStartAttribute("Calle");
                                    w.WriteString(item.Destinatario.Domicilio.Calle.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.NumeroExterior))
                                    {
                                        w.WriteStartAttribute("NumeroExterior");
                                        w.WriteString(item.Destinatario.Domicilio.NumeroExterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.NumeroInterior))
                                    {
                                        w.WriteStartAttribute("NumeroInterior");
                                        w.WriteString(item.Destinatario.Domicilio.NumeroInterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.Colonia))
                                    {
                                        w.WriteStartAttribute("Colonia");
                                        w.WriteString(item.Destinatario.Domicilio.Colonia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.Localidad))
                                    {
                                        w.WriteStartAttribute("Localidad");
                                        w.WriteString(item.Destinatario.Domicilio.Localidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.Referencia))
                                    {
                                        w.WriteStartAttribute("Referencia");
                                        w.WriteString(item.Destinatario.Domicilio.Referencia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(item.Destinatario.Domicilio.Municipio))
                                    {
                                        w.WriteStartAttribute("Municipio");
                                        w.WriteString(item.Destinatario.Domicilio.Municipio.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("Estado");
                                    w.WriteString(item.Destinatario.Domicilio.Estado.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Pais");
                                    w.WriteString(item.Destinatario.Domicilio.Pais.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("CodigoPostal");
                                    w.WriteString(item.Destinatario.Domicilio.CodigoPostal.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }

                            // The Mercancias wrapper needs at least one item. Each Mercancia
                            // requires NoIdentificacion and writes CantidadAduana and
                            // ValorUnitarioAduana only when non-zero, with plain ToString.
                            if (item.Mercancias != null && item.Mercancias.Count > 0)
                            {
                                w.WriteStartElement("cce11:Mercancias");

                                foreach (var mercancia in item.Mercancias)
                                {
                                    w.WriteStartElement("cce11:Mercancia");

                                    w.WriteStartAttribute("NoIdentificacion");
                                    w.WriteString(mercancia.NoIdentificacion.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(mercancia.FraccionArancelaria))
                                    {
                                        w.WriteStartAttribute("FraccionArancelaria");
                                        w.WriteString(mercancia.FraccionArancelaria.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (mercancia.CantidadAduana != 0)
                                    {
                                        w.WriteStartAttribute("CantidadAduana");
                                        w.WriteString(mercancia.CantidadAduana.ToString().Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(mercancia.UnidadAduana))
                                    {
                                        w.WriteStartAttribute("UnidadAduana");
                                        w.WriteString(mercancia.UnidadAduana.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (mercancia.ValorUnitarioAduana != 0)
                                    {
                                        w.WriteStartAttribute("ValorUnitarioAduana");
                                        w.WriteString(mercancia.ValorUnitarioAduana.ToString().Replace(",", ""));
                                        w.WriteEndAttribute();
                                    }

                                    // ValorDolares is always written with two decimals, so 1200
                                    // prints "1200.00" after removing the comma.
                                    w.WriteStartAttribute("ValorDolares");
                                    w.WriteString(mercancia.ValorDolares.ToString("N2").Replace(",", ""));
                                    w.WriteEndAttribute();

                                    // DescripcionesEspecificas is iterated without a null check,
                                    // so every Mercancia needs a list, empty when there is nothing
                                    // to describe. Marca is required in each entry.
                                    foreach (var unaDescripcion in mercancia.DescripcionesEspecificas)
                                    {
                                        w.WriteStartElement("cce11:DescripcionesEspecificas");
                                        w.WriteStartAttribute("Marca");
                                        w.WriteString(unaDescripcion.Marca.Trim());
                                        w.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(unaDescripcion.Modelo))
                                        {
                                            w.WriteStartAttribute("Modelo");
                                            w.WriteString(unaDescripcion.Modelo.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(unaDescripcion.SubModelo))
                                        {
                                            w.WriteStartAttribute("SubModelo");
                                            w.WriteString(unaDescripcion.SubModelo.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(unaDescripcion.NumeroSerie))
                                        {
                                            w.WriteStartAttribute("NumeroSerie");
                                            w.WriteString(unaDescripcion.NumeroSerie.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        w.WriteEndElement();
                                    }
                                    // Closes cce11:Mercancia; 2848 closes the Mercancias wrapper
                                    // and 2850 the ComercioExterior entry.
                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }
                            w.WriteEndElement();
                        }
                    }

                    // Comprobante de Gobierno
                    if (comprobante.Complemento.INEConstruccion != null)
                    {
                        // One ine:INE per entry. Version and TipoProceso are required, and
                        // IdContabilidad is omitted when zero.
                        foreach (var item in comprobante.Complemento.INEConstruccion)
                        {
                            w.WriteStartElement("ine:INE");

                            w.WriteStartAttribute("Version");
                            w.WriteString(item.Version.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("TipoProceso");
                            w.WriteString(item.TipoProceso.Trim());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(item.TipoComite))
                            {
                                w.WriteStartAttribute("TipoComite");
                                w.WriteString(item.TipoComite.Trim());
                                w.WriteEndAttribute();
                            }

                            if (item.IdContabilidad != 0)
                            {
                                w.WriteStartAttribute("IdContabilidad");
                                w.WriteString(item.IdContabilidad.ToString());
                                w.WriteEndAttribute();
                            }

                            // Entidad and each entity's Contabilidad list are iterated directly
                            // and must be non-null. ClaveEntidad is required, Ambito is optional,
                            // and each Contabilidad writes its IdContabilidad with plain ToString.
                            foreach (var ine in item.Entidad)
                            {
                                w.WriteStartElement("ine:Entidad");

                                w.WriteStartAttribute("ClaveEntidad");
                                w.WriteString(ine.ClaveEntidad.Trim());
                                w.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ine.Ambito))
                                {
                                    w.WriteStartAttribute("Ambito");
                                    w.WriteString(ine.Ambito.Trim());
                                    w.WriteEndAttribute();
                                }

                                foreach (var cont in ine.Contabilidad)
                                {
                                    w.WriteStartElement("ine:Contabilidad");

                                    w.WriteStartAttribute("IdContabilidad");
                                    w.WriteString(cont.IdContabilidad.ToString());
                                    w.WriteEndAttribute();
                                    w.WriteEndElement();
                                }

                                w.WriteEndElement();
                            }
                            w.WriteEndElement();
                        }
                    }

                    // Leyendas Fiscales.
                    if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                    {
                        // version is required and trimmed.
                        w.WriteStartElement("leyendasFisc:LeyendasFiscales");

                        w.WriteStartAttribute("version");
                        w.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                        w.WriteEndAttribute();

                        foreach (Entities.Complementos.CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
                        {
                            w.WriteStartElement("leyendasFisc:Leyenda");

                            // disposicionFiscal and norma are written only when non-null and
                            // non-blank after trimming. textoLeyenda is trimmed before its empty
                            // test, so it must be non-null.
                            if ((leyenda.disposicionFiscal != null) && !string.IsNullOrEmpty(leyenda.disposicionFiscal.Trim()))
                            {
                                w.WriteStartAttribute("disposicionFiscal");
                                w.WriteString(leyenda.disposicionFiscal.Trim());
                                w.WriteEndAttribute();
                            }

                            if ((leyenda.norma != null) && !string.IsNullOrEmpty(leyenda.norma.Trim()))
                            {
                                w.WriteStartAttribute("norma");
                                w.WriteString(leyenda.norma.Trim());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(leyenda.textoLeyenda.Trim()))
                            {
                                w.WriteStartAttribute("textoLeyenda");
                                w.WriteString(leyenda.textoLeyenda.Trim());
                                w.WriteEndAttribute();
                            }

                            w.WriteEndElement();
                        }

                        // Closes leyendasFisc:LeyendasFiscales.
                        w.WriteEndElement();
                    }

                    // Complemento CartaPorte20.
                    GeneraXml_CartaPorte20(w, comprobante, CantidadDecimales, configuracion);

                    // Closes cfdi:Complemento. GeneraXml_CartaPorte20 runs just before this for
                    // every Complemento written, with the same writer, so whatever it writes
                    // becomes a child of this element and must leave the nesting balanced.
                    w.WriteEndElement();
                }

                // Closes the root cfdi:Comprobante, the last element of the document.
                w.WriteEndElement();
                // Close flushes the writer's buffered output into ms and closes the stream.
                // MemoryStream.ToArray still returns the full contents after the stream is closed.
                w.Close();

                // Copies the complete encoded document, including the XML declaration, into the
                // array that is returned.
                bytCfdi = ms.ToArray();
            }
            catch (Exception generaArchivoXmlEx)
            {
                // Rethrows the same exception object, so callers see the original exception type
                // and receive no bytes.
                throw generaArchivoXmlEx;
            }

            // Reached only after a full write, so the returned array always holds a complete
            // document.
            return bytCfdi;
        }
    }
}
