/*
 * Writes one CFDI 3.x invoice to XML by hand, using an XmlTextWriter over a MemoryStream, and
 * returns the bytes. The steps run in a fixed order: namespace declarations and the
 * xsi:schemaLocation list (chosen from the complements present), root attributes, Emisor,
 * Receptor, Conceptos with per-line complements, invoice taxes, and an optional cfdi:Complemento
 * holding each populated complement. Most amounts share one "N" pattern built from the caller's
 * decimal count, with commas removed afterwards. The namespace section repeats the presence tests
 * the element sections use, so changing one test usually means changing its partner. Optional
 * values are skipped when null or empty, while required ones are trimmed without checks and must
 * be set.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using System.Text;
using System.IO;
using Org.BouncyCastle.X509;
using System.Linq;
using CFDLib.Entities;
using CFDLib.Entities.Complementos;
using CFDLib.Interfaces;
using CFDLib.Enumerations;
using CFDLib.Bussines;
using CFDLib.Entities.Servicios_parciales_construccion;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.INEConstruccion;

namespace CFDLib
{
    public partial class CFD3
    {
        /// <summary>
        /// Builds the whole document for one comprobante. CantidadDecimales sets the digits after
        /// the point for most amounts, so 2 yields the pattern N2. configuracion is read only for
        /// HideExchangeRate. Sello, NoCertificado, Certificado and FechaFormatted are copied as
        /// given, so the caller must fill them before calling; nothing here signs or formats them.
        /// </summary>
        public byte[] GeneraArchivoXml(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Any exception raised while writing, such as a Trim on a required value that is null,
            // reaches the caller, and no partial byte array is returned in that case.
            try
            {
                // auxiliar string to configure the decimal value

                string decimalAux = string.Format("N{0}", CantidadDecimales);
                // The memory stream collects the whole document. It is read back with ToArray only
                // after the writer is closed at the end, because the writer buffers text that
                // reaches the stream only when flushed.
                MemoryStream memStream = new MemoryStream();
                // Encoding.UTF8 makes the XML declaration from WriteStartDocument name utf-8. The
                // underlying stream writer also places that encoding's byte order mark at the
                // start of the returned bytes.
                XmlTextWriter writer = new XmlTextWriter(memStream, Encoding.UTF8);


                // Start writing markup.
                writer.WriteStartDocument();
                // Formatted text with indenting is more readable but uses more memory. 
                writer.Formatting = Formatting.Indented;
                // Write the root element.
                writer.WriteStartElement("cfdi:Comprobante");
                // Namespace declarations are written as ordinary attributes named xmlns:prefix on
                // the root element. Every prefixed element name written later in the method
                // depends on the matching declaration being present here, so all of them must be
                // written before any child element is started.
                writer.WriteStartAttribute("xmlns:cfdi");
                writer.WriteString("http://www.sat.gob.mx/cfd/3");
                writer.WriteEndAttribute();
                // The xsi prefix is declared because the xsi:schemaLocation attribute written
                // further down uses it.
                writer.WriteStartAttribute("xmlns:xsi");
                writer.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                writer.WriteEndAttribute();

                // Declares the terceros prefix if at least one concepto has a PorCuentadeTerceros
                // complement. Find first rules out lists in which no line has a
                // ComplementoConcepto at all, and a null Conceptos list skips the whole test.
                if (comprobante.Conceptos != null
                    && comprobante.Conceptos.Find(x => x.ComplementoConcepto != null) != null)
                {
                    // FindAll keeps only lines whose ComplementoConcepto is set, so within this
                    // loop the deciding test is whether PorCuentadeTerceros is present.
                    foreach (ConceptoEntity a in comprobante.Conceptos.FindAll(x => x.ComplementoConcepto != null))
                    {
                        if (a.ComplementoConcepto != null && a.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            writer.WriteStartAttribute("xmlns:terceros");
                            writer.WriteString("http://www.sat.gob.mx/terceros");
                            writer.WriteEndAttribute();
                            // The break stops the loop at the first third-party line, so
                            // xmlns:terceros is written once however many conceptos are billed for
                            // third parties. A second identical attribute on the same element
                            // would make the XML malformed.
                            break;
                        }
                    }
                }

                // Each block below declares one complement prefix only when its data is present.
                // The implocal test here matches the ImpuestosLocales test that later writes
                // implocal:ImpuestosLocales inside cfdi:Complemento.
                if (comprobante.Complemento != null &&
                    comprobante.Complemento.ImpuestosLocales != null)
                {
                    writer.WriteStartAttribute("xmlns:implocal");
                    writer.WriteString("http://www.sat.gob.mx/implocal");
                    writer.WriteEndAttribute();
                }

                // ComplementoDetallista is read from the comprobante itself, not from Complemento,
                // so this test works even when Complemento is null.
                if (comprobante.ComplementoDetallista != null)
                {
                    writer.WriteStartAttribute("xmlns:detallista");
                    writer.WriteString("http://www.sat.gob.mx/detallista");
                    writer.WriteEndAttribute();
                }

                // The nomina prefix is tied to NominaEntity, the 1.1 payroll data, and nomina12 is
                // tied to NominaEntity12. A comprobante carrying both declares both prefixes.
                if (comprobante.Complemento != null &&
                    comprobante.Complemento.NominaEntity != null)
                {
                    writer.WriteStartAttribute("xmlns:nomina");
                    writer.WriteString("http://www.sat.gob.mx/nomina");
                    writer.WriteEndAttribute();
                }

                if (comprobante.Complemento != null &&
                    comprobante.Complemento.NominaEntity12 != null)
                {
                    writer.WriteStartAttribute("xmlns:nomina12");
                    writer.WriteString("http://www.sat.gob.mx/nomina12");
                    writer.WriteEndAttribute();
                }

                // This block tests the Nomina12 property rather than NominaEntity12. The nomina12
                // elements written later in cfdi:Complemento come from NominaEntity12.
                if (comprobante.Complemento != null && comprobante.Complemento.Nomina12 != null)
                {
                    writer.WriteStartAttribute("xmlns:nomina12");
                    writer.WriteString("http://www.sat.gob.mx/nomina12");
                    writer.WriteEndAttribute();
                }

                // Declared when the notary complement entity is set. Its element is written in the
                // cfdi:Complemento section under the same null test.
                if (comprobante.Complemento != null &&
                    comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    writer.WriteStartAttribute("xmlns:notariospublicos");
                    writer.WriteString("http://www.sat.gob.mx/notariospublicos");
                    writer.WriteEndAttribute();
                }

                // Declares the used-vehicle prefix under the same null test that later writes
                // vehiculousado:VehiculoUsado.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    writer.WriteStartAttribute("xmlns:vehiculousado");
                    writer.WriteString("http://www.sat.gob.mx/vehiculousado");
                    writer.WriteEndAttribute();
                }


                // ventavehiculos is declared here on the root, but its element is written inside
                // each concepto's cfdi:ComplementoConcepto, not inside cfdi:Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                {
                    writer.WriteStartAttribute("xmlns:ventavehiculos");
                    writer.WriteString("http://www.sat.gob.mx/ventavehiculos");
                    writer.WriteEndAttribute();
                }

                // The prefix text servicioparcial differs from the last segment of its namespace
                // URI. The elements written later use the short prefix, so the prefix and the URI
                // must stay exactly as they are.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                {
                    writer.WriteStartAttribute("xmlns:servicioparcial");
                    writer.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    writer.WriteEndAttribute();
                }

                // Besides declaring cce, the presence of ComercioExteriorConstruccion also
                // switches each concepto importe to two decimals further down.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                {
                    writer.WriteStartAttribute("xmlns:cce");
                    writer.WriteString("http://www.sat.gob.mx/ComercioExterior");
                    writer.WriteEndAttribute();
                }

                // The ine prefix follows the same null test that later writes one ine:INE element
                // per entry of INEConstruccion.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    writer.WriteStartAttribute("xmlns:ine");
                    writer.WriteString("http://www.sat.gob.mx/ine");
                    writer.WriteEndAttribute();
                }

                // Pagos needs more than a RecepcionPagos object: its Pagos list must be non-null
                // and hold at least one payment. An empty list declares nothing here and, under
                // the same test, writes no pago10:Pagos later.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    writer.WriteStartAttribute("xmlns:pago10");
                    writer.WriteString("http://www.sat.gob.mx/Pagos");
                    writer.WriteEndAttribute();
                }

                // As with Pagos, fiscal legends need a non-empty Leyendas list. The same
                // three-part test is repeated at the schema list and at the element itself.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    writer.WriteStartAttribute("xmlns:leyendasFisc");
                    writer.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    writer.WriteEndAttribute();
                }
                // Starts the space-separated schemaLocation value with the base pair: namespace
                // URI first, then its schema file. Version "3.0" selects cfdv3.xsd, and any other
                // value, such as "3.2", selects cfdv32.xsd. Every fragment begins with a space,
                // which is why the finished value is trimmed before writing.
                string add = comprobante.Version == "3.0" ? " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv3.xsd" : " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd";

                // Each following append adds one namespace and schema pair under the same
                // condition as the matching xmlns declaration, keeping the list in pairs. For
                // example, a comprobante with ImpuestosLocales and at least one payment ends up
                // with three pairs, in this order: cfd/3, implocal, Pagos.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                    add += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";

                // The detallista pair depends on ComplementoDetallista alone, matching the
                // root-level declaration above.
                if (comprobante.ComplementoDetallista != null)
                    add += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";

                // The 1.1 payroll pair points to nomina11.xsd and is added when NominaEntity is
                // set.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
                    add += " http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina11.xsd";
                // The nomina12 schema pair depends on NominaEntity12 alone.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                    add += " http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";

                // Adds the notary schema pair under the NotariosPublicosEntity test.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    add += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }
                // Adds the used-vehicle schema pair under the same test as its declaration.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    add += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }


                // The ventavehiculos11.xsd pair covers the vehicle element that is repeated inside
                // each concepto's ComplementoConcepto.
                if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                    add += " http://www.sat.gob.mx/ventavehiculos http://www.sat.gob.mx/sitio_internet/cfd/ventavehiculos/ventavehiculos11.xsd";

                // Adds the servicioparcialconstruccion pair. Its namespace URI is the one bound to
                // the servicioparcial prefix on the root.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                    add += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";

                // Adds the ComercioExterior10.xsd pair, with the namespace URI spelled exactly as
                // in the cce declaration above.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                    add += " http://www.sat.gob.mx/ComercioExterior http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior/ComercioExterior10.xsd";

                // Adds the ine11.xsd pair when any INE data is present.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                    add += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";

                // The Pagos pair uses the same non-empty list test as the pago10 declaration and
                // the pago10:Pagos element.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                    add += " http://www.sat.gob.mx/Pagos http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd";

                // Repeats the third-party search from the namespace section. The break keeps a
                // single terceros11.xsd pair however many lines carry third-party data.
                if (comprobante.Conceptos != null
                    && comprobante.Conceptos.Find(x => x.ComplementoConcepto != null) != null)
                {
                    foreach (ConceptoEntity a in comprobante.Conceptos.FindAll(x => x.ComplementoConcepto != null))
                    {
                        if (a.ComplementoConcepto != null && a.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            add += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                            break;
                        }
                    }
                }


                // The leyendasFisc.xsd pair is the last one appended, so with legends present it
                // ends the schemaLocation value.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    add += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // Trim removes the space that starts the first fragment, so the value begins
                // directly with the cfd/3 namespace URI.
                writer.WriteStartAttribute("xsi:schemaLocation");
                writer.WriteString(add.Trim());
                writer.WriteEndAttribute();

                // version is written from comprobante.Version, which must be non-null. The same
                // value chose the schema file above and decides below whether the 2.2/3.2-only
                // attributes and RegimenFiscal are written.
                writer.WriteStartAttribute("version");
                writer.WriteString(comprobante.Version.Trim());
                writer.WriteEndAttribute();

                // serie is optional and omitted when null or empty. Folio below has no such check.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    writer.WriteStartAttribute("serie");
                    writer.WriteString(comprobante.Serie.Trim());
                    writer.WriteEndAttribute();
                }

                // Folio is turned into text with ToString and then trimmed, so whatever type it
                // holds, its default text form is written.
                writer.WriteStartAttribute("folio");
                writer.WriteString(comprobante.Folio.ToString().Trim());
                writer.WriteEndAttribute();

                // FechaFormatted is copied as is. This method does no date formatting for the main
                // fecha, so the caller supplies the final text.
                writer.WriteStartAttribute("fecha");
                writer.WriteString(comprobante.FechaFormatted.Trim());
                writer.WriteEndAttribute();

                // sello is copied as given. Nothing in this method signs the data, so the
                // comprobante must already hold the signature text, and a null value makes Trim
                // throw.
                writer.WriteStartAttribute("sello");
                writer.WriteString(comprobante.Sello.Trim());
                writer.WriteEndAttribute();

                // formaDePago and noCertificado are required and are trimmed without a presence
                // check.
                writer.WriteStartAttribute("formaDePago");
                writer.WriteString(comprobante.FormaDePago.Trim());
                writer.WriteEndAttribute();

                writer.WriteStartAttribute("noCertificado");
                writer.WriteString(comprobante.NoCertificado.Trim());
                writer.WriteEndAttribute();

                // certificado is skipped only when it equals the empty string. Any other value is
                // trimmed and written, so a null value here throws on Trim.
                if (comprobante.Certificado != string.Empty)
                {
                    writer.WriteStartAttribute("certificado");
                    writer.WriteString(comprobante.Certificado.Trim());
                    writer.WriteEndAttribute();
                }

                // condicionesDePago follows the same rule as certificado: only the exact empty
                // string omits it.
                if (comprobante.CondicionesDePago != string.Empty)
                {
                    writer.WriteStartAttribute("condicionesDePago");
                    writer.WriteString(comprobante.CondicionesDePago.Trim());
                    writer.WriteEndAttribute();
                }

                // Amounts use the shared pattern. With CantidadDecimales 2 and a subtotal of
                // 12345.5, N2 gives 12,345.50 under a culture whose group separator is a comma,
                // and removing commas leaves 12345.50.
                writer.WriteStartAttribute("subTotal");
                writer.WriteString(comprobante.SubTotal.ToString(decimalAux).Replace(",", "").Trim());
                writer.WriteEndAttribute();

                // descuento is always written, even when it is zero. With two decimals a zero
                // discount becomes 0.00.
                writer.WriteStartAttribute("descuento");
                writer.WriteString(comprobante.Descuento.ToString(decimalAux).Replace(",", "").Trim());
                writer.WriteEndAttribute();

                // motivoDescuento appears only when the caller gave a reason, so a zero descuento
                // with no reason writes just the numeric attribute.
                if (!string.IsNullOrEmpty(comprobante.MotivoDescuento))
                {
                    writer.WriteStartAttribute("motivoDescuento");
                    writer.WriteString(comprobante.MotivoDescuento.Trim());
                    writer.WriteEndAttribute();
                }

                // HideExchangeRate suppresses TipoCambio entirely. Otherwise a comprobante
                // carrying NominaEntity12 always gets 1, and any other gets its own rate in the
                // shared pattern, so 17.5 with N4 becomes 17.5000.
                if (!configuracion.HideExchangeRate)
                {
                    writer.WriteStartAttribute("TipoCambio");
                    writer.WriteString(comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null ? "1" : comprobante.TipoCambio.ToString(decimalAux).Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                }

                // Moneda is optional, and TipoCambio above does not depend on it.
                if (!string.IsNullOrEmpty(comprobante.Moneda))
                {
                    writer.WriteStartAttribute("Moneda");
                    writer.WriteString(comprobante.Moneda.Trim());
                    writer.WriteEndAttribute();
                }

                // total uses the same pattern as subTotal. It is taken from the entity, not
                // recomputed from subtotal, discount and taxes.
                writer.WriteStartAttribute("total");
                writer.WriteString(comprobante.Total.ToString(decimalAux).Replace(",", "").Trim());
                writer.WriteEndAttribute();

                // metodoDePago is omitted when null or empty.
                if (!string.IsNullOrEmpty(comprobante.MetodoDePago))
                {
                    writer.WriteStartAttribute("metodoDePago");
                    writer.WriteString(comprobante.MetodoDePago.Trim());
                    writer.WriteEndAttribute();
                }

                // tipoDeComprobante is the ToString text of the value, trimmed.
                writer.WriteStartAttribute("tipoDeComprobante");
                writer.WriteString(comprobante.TipoDeComprobante.ToString().Trim());
                writer.WriteEndAttribute();

                // These attributes and the RegimenFiscal element below are written only for
                // versions 2.2 and 3.2. A 3.0 comprobante gets none of them, even when the fields
                // are set.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                {
                    // A positive amount marks an original fiscal folio; zero or a negative value
                    // omits the attribute.
                    if (comprobante.MontoFolioFiscalOrig > 0)
                    {
                        writer.WriteStartAttribute("MontoFolioFiscalOrig");
                        writer.WriteString(comprobante.MontoFolioFiscalOrig.ToString(decimalAux).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }

                    // Dates not later than the cut-off built here, which include the DateTime
                    // default, count as unset. A later date is formatted by
                    // FacturaHandler.FormatDateISO8601.
                    if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1))
                    {
                        writer.WriteStartAttribute("FechaFolioFiscalOrig");
                        writer.WriteString(new FacturaHandler().FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                        writer.WriteEndAttribute();
                    }

                    // SerieFolioFiscalOrig and FolioFiscalOrig are each optional and checked on
                    // their own, so either can appear without the other.
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                    {
                        writer.WriteStartAttribute("SerieFolioFiscalOrig");
                        writer.WriteString(comprobante.SerieFolioFiscalOrig.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                    {
                        writer.WriteStartAttribute("FolioFiscalOrig");
                        writer.WriteString(comprobante.FolioFiscalOrig.Trim());
                        writer.WriteEndAttribute();
                    }

                    // NumCtaPago is omitted when null or empty.
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                    {
                        writer.WriteStartAttribute("NumCtaPago");
                        writer.WriteString(comprobante.NumCtaPago.Trim());
                        writer.WriteEndAttribute();
                    }

                    // LugarExpedicion is written for every 2.2/3.2 comprobante and trimmed without
                    // a check, so it must be set for those versions.
                    writer.WriteStartAttribute("LugarExpedicion");
                    writer.WriteString(comprobante.LugarExpedicion.Trim());
                    writer.WriteEndAttribute();
                }

                // cfdi:Emisor stays open while its fiscal address, issue address and regime
                // children are written. The matching WriteEndElement comes after RegimenFiscal.
                writer.WriteStartElement("cfdi:Emisor");

                // rfc is required. nombre below is optional for the emisor, unlike the receptor.
                writer.WriteStartAttribute("rfc");
                writer.WriteString(comprobante.Emisor.RFC.Trim());
                writer.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    writer.WriteStartAttribute("nombre");
                    writer.WriteString(comprobante.Emisor.Nombre.Trim());
                    writer.WriteEndAttribute();
                }

                // DomicilioFiscal is optional as a whole, but once present, calle, municipio,
                // estado, pais and codigoPostal are written without checks and must be non-null.
                // The other parts are skipped when empty.
                if (comprobante.Emisor.DomicilioFiscal != null)
                {
                    writer.WriteStartElement("cfdi:DomicilioFiscal");

                    writer.WriteStartAttribute("calle");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Calle.Trim());
                    writer.WriteEndAttribute();

                    // noExterior, noInterior and colonia are optional. The writer emits attributes
                    // in call order, so the sequence of these blocks sets the attribute order in
                    // the output.
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                    {
                        writer.WriteStartAttribute("noExterior");
                        writer.WriteString(comprobante.Emisor.DomicilioFiscal.NoExterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                    {
                        writer.WriteStartAttribute("noInterior");
                        writer.WriteString(comprobante.Emisor.DomicilioFiscal.NoInterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                    {
                        writer.WriteStartAttribute("colonia");
                        writer.WriteString(comprobante.Emisor.DomicilioFiscal.Colonia.Trim());
                        writer.WriteEndAttribute();
                    }

                    // localidad and referencia are likewise skipped when empty.
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                    {
                        writer.WriteStartAttribute("localidad");
                        writer.WriteString(comprobante.Emisor.DomicilioFiscal.Localidad.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                    {
                        writer.WriteStartAttribute("referencia");
                        writer.WriteString(comprobante.Emisor.DomicilioFiscal.Referencia.Trim());
                        writer.WriteEndAttribute();
                    }

                    // The last four address attributes are mandatory here and come after the
                    // optional ones.
                    writer.WriteStartAttribute("municipio");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Municipio.Trim());
                    writer.WriteEndAttribute();

                    writer.WriteStartAttribute("estado");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Estado.Trim());
                    writer.WriteEndAttribute();

                    writer.WriteStartAttribute("pais");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.Pais.Trim());
                    writer.WriteEndAttribute();

                    writer.WriteStartAttribute("codigoPostal");
                    writer.WriteString(comprobante.Emisor.DomicilioFiscal.CodigoPostal.Trim());
                    writer.WriteEndAttribute();

                    // Closes DomicilioFiscal. Without this call, ExpedidoEn would be nested inside
                    // the fiscal address instead of sitting beside it under Emisor.
                    writer.WriteEndElement();
                }

                // ExpedidoEn is looser than DomicilioFiscal: only pais is written unconditionally,
                // and every other part, including calle, is written only when non-empty.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    writer.WriteStartElement("cfdi:ExpedidoEn");

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                    {
                        writer.WriteStartAttribute("calle");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Calle.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                    {
                        writer.WriteStartAttribute("noExterior");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.NoExterior.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                    {
                        writer.WriteStartAttribute("noInterior");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.NoInterior.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                    {
                        writer.WriteStartAttribute("colonia");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Colonia.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                    {
                        writer.WriteStartAttribute("localidad");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Localidad.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                    {
                        writer.WriteStartAttribute("referencia");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Referencia.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                    {
                        writer.WriteStartAttribute("municipio");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Municipio.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                    {
                        writer.WriteStartAttribute("estado");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.Estado.Trim());
                        writer.WriteEndAttribute();
                    }

                    // pais has no empty check, so an ExpedidoEn object must always carry a
                    // country, or Trim throws.
                    writer.WriteStartAttribute("pais");
                    writer.WriteString(comprobante.Emisor.ExpedidoEn.Pais.Trim());
                    writer.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                    {
                        writer.WriteStartAttribute("codigoPostal");
                        writer.WriteString(comprobante.Emisor.ExpedidoEn.CodigoPostal.Trim());
                        writer.WriteEndAttribute();
                    }

                    // Closes ExpedidoEn before the regime element, keeping RegimenFiscal a direct
                    // child of Emisor.
                    writer.WriteEndElement();
                }


                // RegimenFiscal uses the same 2.2/3.2 test as the root attributes.
                // Emisor.RegimenFiscal becomes its Regimen attribute and must be non-null for
                // those versions.
                if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
                {
                    writer.WriteStartElement("cfdi:RegimenFiscal");

                    writer.WriteStartAttribute("Regimen");
                    writer.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                    writer.WriteEndAttribute();

                    writer.WriteEndElement();
                }

                // Closes cfdi:Emisor. Moving or dropping this call would nest cfdi:Receptor inside
                // the emisor.
                writer.WriteEndElement();

                // cfdi:Receptor follows Emisor directly. rfc and nombre are both written without
                // presence checks.
                writer.WriteStartElement("cfdi:Receptor");

                writer.WriteStartAttribute("rfc");
                writer.WriteString(comprobante.Receptor.RFC.Trim());
                writer.WriteEndAttribute();

                // Unlike the emisor name, the receptor nombre has no empty check, so
                // Receptor.Nombre must be non-null.
                writer.WriteStartAttribute("nombre");
                writer.WriteString(comprobante.Receptor.Nombre.Trim());
                writer.WriteEndAttribute();

                // The receptor address is optional. Within it only pais is unconditional, the same
                // rule as ExpedidoEn.
                if (comprobante.Receptor.Domicilio != null)
                {
                    writer.WriteStartElement("cfdi:Domicilio");

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                    {
                        writer.WriteStartAttribute("calle");
                        writer.WriteString(comprobante.Receptor.Domicilio.Calle.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                    {
                        writer.WriteStartAttribute("noExterior");
                        writer.WriteString(comprobante.Receptor.Domicilio.NoExterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                    {
                        writer.WriteStartAttribute("noInterior");
                        writer.WriteString(comprobante.Receptor.Domicilio.NoInterior.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                    {
                        writer.WriteStartAttribute("colonia");
                        writer.WriteString(comprobante.Receptor.Domicilio.Colonia.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                    {
                        writer.WriteStartAttribute("localidad");
                        writer.WriteString(comprobante.Receptor.Domicilio.Localidad.Trim());
                        writer.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                    {
                        writer.WriteStartAttribute("referencia");
                        writer.WriteString(comprobante.Receptor.Domicilio.Referencia.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                    {
                        writer.WriteStartAttribute("municipio");
                        writer.WriteString(comprobante.Receptor.Domicilio.Municipio.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                    {
                        writer.WriteStartAttribute("estado");
                        writer.WriteString(comprobante.Receptor.Domicilio.Estado.Trim());
                        writer.WriteEndAttribute();
                    }

                    // pais is trimmed without a check and must be set whenever a Domicilio object
                    // is given.
                    writer.WriteStartAttribute("pais");
                    writer.WriteString(comprobante.Receptor.Domicilio.Pais.Trim());
                    writer.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                    {
                        writer.WriteStartAttribute("codigoPostal");
                        writer.WriteString(comprobante.Receptor.Domicilio.CodigoPostal.Trim());
                        writer.WriteEndAttribute();
                    }

                    writer.WriteEndElement();
                }

                // Closes cfdi:Receptor before Conceptos starts.
                writer.WriteEndElement();

                // cfdi:Conceptos is always written, and the loop below enumerates
                // comprobante.Conceptos directly, so the list must be non-null. An empty list
                // produces an empty Conceptos element.
                writer.WriteStartElement("cfdi:Conceptos");

                foreach (ConceptoEntity a in comprobante.Conceptos)
                {
                    writer.WriteStartElement("cfdi:Concepto");

                    // cantidad is forced to 1 on every line of a comprobante carrying
                    // NominaEntity12. Otherwise it uses the shared pattern, so a quantity of 3
                    // with N2 becomes 3.00.
                    writer.WriteStartAttribute("cantidad");
                    writer.WriteString(comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null ? "1" : a.Cantidad.ToString(decimalAux).Replace(",", "").Trim());
                    writer.WriteEndAttribute();

                    // unidad and noIdentificacion are optional and skipped when empty.
                    if (!string.IsNullOrEmpty(a.Unidad))
                    {
                        writer.WriteStartAttribute("unidad");
                        writer.WriteString(a.Unidad.Trim());
                        writer.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(a.NoIdentificacion))
                    {
                        writer.WriteStartAttribute("noIdentificacion");
                        writer.WriteString(a.NoIdentificacion.Trim());
                        writer.WriteEndAttribute();
                    }

                    // descripcion is required and trimmed, so a line without a description throws
                    // here.
                    writer.WriteStartAttribute("descripcion");
                    writer.WriteString(a.Descripcion.Trim());
                    writer.WriteEndAttribute();

                    // valorUnitario keeps the shared pattern even when the importe below switches
                    // to two decimals.
                    writer.WriteStartAttribute("valorUnitario");
                    writer.WriteString(a.ValorUnitario.ToString(decimalAux).Replace(",", "").Trim());
                    writer.WriteEndAttribute();

                    // importe switches to a fixed two-decimal format whenever a comercio exterior
                    // complement is present. With CantidadDecimales 4, an importe of 250 becomes
                    // 250.00 instead of 250.0000.
                    writer.WriteStartAttribute("importe");
                    writer.WriteString(a.Importe.ToString(comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null ? "N2" : decimalAux).Replace(",", "").Trim());
                    writer.WriteEndAttribute();

                    // Each customs record becomes its own cfdi:InformacionAduanera child. numero,
                    // fecha and aduana are all required, and fecha is already text, so it is
                    // copied after trimming rather than formatted.
                    if (a.InformacionAduanera != null && a.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduaneraEntity c in a.InformacionAduanera)
                        {
                            writer.WriteStartElement("cfdi:InformacionAduanera");

                            writer.WriteStartAttribute("numero");
                            writer.WriteString(c.Numero.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("fecha");
                            writer.WriteString(c.Fecha.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("aduana");
                            writer.WriteString(c.Aduana.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteEndElement();
                        }
                    }

                    // CuentaPredial is a list, and each entry writes one cfdi:CuentaPredial with a
                    // single numero. A non-null empty list writes nothing.
                    if (a.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity cp in a.CuentaPredial)
                        {
                            writer.WriteStartElement("cfdi:CuentaPredial");
                            writer.WriteStartAttribute("numero");
                            writer.WriteString(cp.CuentaPredial.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                    }

                    //Complemento de concepto
                    if (comprobante.Complemento != null
                        && comprobante.Complemento.VentaVehiculos != null
                        || a.ComplementoConcepto != null
                        && a.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        // The condition above groups as (Complemento with VentaVehiculos) or (this
                        // line with PorCuentadeTerceros), because && binds tighter than ||. The
                        // wrapper is therefore written on every concepto when the comprobante has
                        // VentaVehiculos, and otherwise only on third-party lines.
                        writer.WriteStartElement("cfdi:ComplementoConcepto");
                        // VentaVehiculos comes from the comprobante, not the concepto, so the same
                        // vehicle element is repeated under each line's ComplementoConcepto.
                        if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                        {
                            VentaVehiculosEntity vh = comprobante.Complemento.VentaVehiculos;

                            // The vehicle element opens inside the wrapper. version is trimmed,
                            // while ClaveVehicular and Niv are written as stored.
                            writer.WriteStartElement("ventavehiculos:VentaVehiculos");

                            writer.WriteStartAttribute("version");
                            writer.WriteString(vh.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("ClaveVehicular");
                            writer.WriteString(vh.ClaveVehicular);
                            writer.WriteEndAttribute();

                            // The attribute is named Niv here, while the used-vehicle complement
                            // later writes NIV from a property of the same name.
                            if (!string.IsNullOrEmpty(vh.NIV))
                            {
                                writer.WriteStartAttribute("Niv");
                                writer.WriteString(vh.NIV);
                                writer.WriteEndAttribute();
                            }

                            // The customs child is written only when AduanaNumero is set. Its
                            // fecha is formatted as yyyy-MM-dd from AduanaFecha, and aduana is
                            // optional.
                            if (!string.IsNullOrEmpty(vh.AduanaNumero))
                            {
                                writer.WriteStartElement("ventavehiculos:InformacionAduanera");

                                writer.WriteStartAttribute("numero");
                                writer.WriteString(vh.AduanaNumero);
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("fecha");
                                writer.WriteString(vh.AduanaFecha.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(vh.Aduana))
                                {
                                    writer.WriteStartAttribute("aduana");
                                    writer.WriteString(vh.Aduana);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes VentaVehiculos. A third-party element for the same line, if
                            // any, follows it inside the same wrapper.
                            writer.WriteEndElement();
                        }

                        // Third-party data is read from this line's own ComplementoConcepto,
                        // unlike the vehicle data above.
                        if (a.ComplementoConcepto != null && a.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            writer.WriteStartElement("terceros:PorCuentadeTerceros");

                            // version and rfc are required for PorCuentadeTerceros and are trimmed
                            // without checks. nombre is optional.
                            writer.WriteStartAttribute("version");
                            writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("rfc");
                            writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.Nombre))
                            {
                                writer.WriteStartAttribute("nombre");
                                writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                writer.WriteEndAttribute();
                            }

                            // The third party's fiscal address is optional, and inside it every
                            // part, pais included, is written only when non-empty.
                            if (a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                            {
                                writer.WriteStartElement("terceros:InformacionFiscalTercero ");

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle))
                                {
                                    writer.WriteStartAttribute("calle");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior))
                                {
                                    writer.WriteStartAttribute("noExterior");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior))
                                {
                                    writer.WriteStartAttribute("noInterior");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia))
                                {
                                    writer.WriteStartAttribute("colonia");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad))
                                {
                                    writer.WriteStartAttribute("localidad");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia))
                                {
                                    writer.WriteStartAttribute("referencia");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio))
                                {
                                    writer.WriteStartAttribute("municipio");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado))
                                {
                                    writer.WriteStartAttribute("estado");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais))
                                {
                                    writer.WriteStartAttribute("pais");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
                                {
                                    writer.WriteStartAttribute("codigoPostal");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                    writer.WriteEndAttribute();
                                }
                                // Closes the third party's fiscal address before its customs data.
                                writer.WriteEndElement();
                            }

                            // A single customs record for the third party. fecha is written only
                            // when it differs from DateTime.MinValue, which serves as the unset
                            // value, and uses the yyyy-MM-dd form.
                            if (a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                            {
                                writer.WriteStartElement("terceros:InformacionAduanera");

                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                {
                                    writer.WriteStartAttribute("numero");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                {
                                    writer.WriteStartAttribute("fecha");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                    writer.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                {
                                    writer.WriteStartAttribute("aduana");
                                    writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                    writer.WriteEndAttribute();
                                }
                                writer.WriteEndElement();
                            }

                            // Each Parte becomes a terceros:Parte. cantidad always uses six
                            // decimals regardless of CantidadDecimales, so 2 becomes 2.000000.
                            if (a.ComplementoConcepto.PorCuentadeTerceros.Parte != null && a.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                            {
                                foreach (Entities.Complementos.PagoTerceros.CLS_Parte p in a.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                {
                                    writer.WriteStartElement("terceros:Parte");
                                    writer.WriteStartAttribute("cantidad");
                                    writer.WriteString(p.Cantidad.ToString("N6").Replace(",", ""));
                                    writer.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(p.Unidad))
                                    {
                                        writer.WriteStartAttribute("unidad");
                                        writer.WriteString(p.Unidad.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    // noIdentificacion is trimmed without a check and must be set
                                    // on every Parte. descripcion is written untrimmed.
                                    writer.WriteStartAttribute("noIdentificacion");
                                    writer.WriteString(p.NoIdentificacion.Trim());
                                    writer.WriteEndAttribute();
                                    writer.WriteStartAttribute("descripcion");
                                    writer.WriteString(p.Descripcion);
                                    writer.WriteEndAttribute();
                                    // valorUnitario and importe of a Parte use the shared pattern
                                    // and are omitted when zero or negative, so a part with no
                                    // price writes neither.
                                    if (p.ValorUnitario > 0)
                                    {
                                        writer.WriteStartAttribute("valorUnitario");
                                        writer.WriteString(p.ValorUnitario.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }
                                    if (p.Importe > 0)
                                    {
                                        writer.WriteStartAttribute("importe");
                                        writer.WriteString(p.Importe.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }
                                    // A part may carry several customs records, each with the same
                                    // rules as the third party's own record: optional numero, a
                                    // fecha gated on MinValue, and optional aduana.
                                    if (p.InformacionAduanera != null && p.InformacionAduanera.Count > 0)
                                    {
                                        foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera f in p.InformacionAduanera)
                                        {
                                            writer.WriteStartElement("terceros:InformacionAduanera");
                                            if (!string.IsNullOrEmpty(f.Numero))
                                            {
                                                writer.WriteStartAttribute("numero");
                                                writer.WriteString(f.Numero.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (f.Fecha != DateTime.MinValue)
                                            {
                                                writer.WriteStartAttribute("fecha");
                                                writer.WriteString(f.Fecha.ToString("yyyy-MM-dd"));
                                                writer.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(f.Aduana))
                                            {
                                                writer.WriteStartAttribute("aduana");
                                                writer.WriteString(f.Aduana.Trim());
                                                writer.WriteEndAttribute();
                                            }
                                            writer.WriteEndElement();
                                        }
                                    }
                                    writer.WriteEndElement();
                                }
                            }

                            // The third party's CuentaPredial is a single object, not a list. Its
                            // Numero must be non-null once the object exists.
                            if (a.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null)
                            {
                                writer.WriteStartElement("terceros:CuentaPredial");
                                writer.WriteStartAttribute("numero");
                                writer.WriteString(a.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                writer.WriteEndAttribute();
                                writer.WriteEndElement();
                            }

                            // terceros:Impuestos is written whenever the Impuestos object exists.
                            // Its Retenciones and Traslados wrappers appear only when those lists
                            // have items, so an object with both lists empty yields an empty
                            // element.
                            if (a.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                            {
                                writer.WriteStartElement("terceros:Impuestos");
                                if (a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                {
                                    writer.WriteStartElement("terceros:Retenciones");
                                    // impuesto is the name of the enumImpuestoRetencion member
                                    // matching rt.Impuesto. Enum.GetName returns null for a value
                                    // with no member, which would make Trim throw, so rt.Impuesto
                                    // must be a defined value.
                                    foreach (var rt in a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                    {
                                        writer.WriteStartElement("terceros:Retencion");
                                        writer.WriteStartAttribute("impuesto");
                                        writer.WriteString(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), rt.Impuesto).Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("importe");
                                        writer.WriteString(rt.Importe.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();

                                    }
                                    writer.WriteEndElement();
                                }

                                if (a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                {
                                    writer.WriteStartElement("terceros:Traslados");
                                    // Unlike retentions, the transfer impuesto is already a
                                    // string. tasa and importe both use the shared pattern, so a
                                    // tasa of 16 with N2 is written as 16.00.
                                    foreach (var tr in a.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                    {
                                        writer.WriteStartElement("terceros:Traslado");
                                        writer.WriteStartAttribute("impuesto");
                                        writer.WriteString(tr.Impuesto.Trim());
                                        writer.WriteEndAttribute();
                                        writer.WriteStartAttribute("tasa");
                                        writer.WriteString(tr.Tasa.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                        writer.WriteStartAttribute("importe");
                                        writer.WriteString(tr.Importe.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }
                                    writer.WriteEndElement();
                                }
                                writer.WriteEndElement();
                            }

                            // Closes PorCuentadeTerceros, then the wrapper and the concepto are
                            // closed in that order.
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                    // Closes this cfdi:Concepto. The loop then moves to the next line.
                    writer.WriteEndElement();
                }

                // Closes cfdi:Conceptos after the last line.
                writer.WriteEndElement();

                // cfdi:Impuestos is always written after Conceptos. When comprobante.Impuestos is
                // null, it stays empty.
                writer.WriteStartElement("cfdi:Impuestos");

                if (comprobante.Impuestos != null)
                {
                    // totalImpuestosRetenidos needs both a value and at least one retention.
                    // Retenciones is read without a null check, so it must be a list. For example,
                    // a total of 160 with an empty list omits the attribute.
                    if (comprobante.Impuestos.TotalImpuestosRetenidos.HasValue && comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        writer.WriteStartAttribute("totalImpuestosRetenidos");
                        writer.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(decimalAux).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }

                    // totalImpuestosTrasladados follows the same rule: a value and at least one
                    // transfer are needed. Traslados must also be a non-null list.
                    if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue && comprobante.Impuestos.Traslados.Count > 0)
                    {
                        writer.WriteStartAttribute("totalImpuestosTrasladados");
                        writer.WriteString(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(decimalAux).Replace(",", "").Trim());
                        writer.WriteEndAttribute();
                    }

                    // The Retenciones wrapper appears only when the list has items. Each
                    // RetencionEntity becomes one cfdi:Retencion with the ToString text of its
                    // impuesto and its importe in the shared pattern.
                    if (comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        writer.WriteStartElement("cfdi:Retenciones");

                        foreach (RetencionEntity a in comprobante.Impuestos.Retenciones)
                        {
                            writer.WriteStartElement("cfdi:Retencion");

                            writer.WriteStartAttribute("impuesto");
                            writer.WriteString(a.Impuesto.ToString().Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("importe");
                            writer.WriteString(a.Importe.ToString(decimalAux).Replace(",", "").Trim());
                            writer.WriteEndAttribute();

                            writer.WriteEndElement();
                        }

                        writer.WriteEndElement();
                    }

                    // Each TrasladoEntity writes impuesto, tasa and importe. tasa uses the same
                    // decimal pattern as the amounts, so a rate of 16 with N2 is written 16.00.
                    if (comprobante.Impuestos.Traslados.Count > 0)
                    {
                        writer.WriteStartElement("cfdi:Traslados");

                        foreach (TrasladoEntity a in comprobante.Impuestos.Traslados)
                        {
                            writer.WriteStartElement("cfdi:Traslado");

                            writer.WriteStartAttribute("impuesto");
                            writer.WriteString(a.Impuesto.ToString().Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("tasa");
                            writer.WriteString(a.Tasa.ToString(decimalAux).Replace(",", "").Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("importe");
                            writer.WriteString(a.Importe.ToString(decimalAux).Replace(",", "").Trim());
                            writer.WriteEndAttribute();

                            writer.WriteEndElement();
                        }

                        writer.WriteEndElement();
                    }
                }

                // Closes cfdi:Impuestos. The complement wrapper, if any, is written after it.
                writer.WriteEndElement();

                if (comprobante.Complemento != null &&
                    (comprobante.Complemento.ImpuestosLocales != null
                    || comprobante.Complemento.NominaEntity != null
                    || comprobante.Complemento.NominaEntity12 != null
                    || comprobante.Complemento.NotariosPublicosEntity != null
                    || comprobante.Complemento.VehiculoUsado != null
                    || comprobante.Complemento.ServiciosParcialesContruccion != null
                    || comprobante.Complemento.ComercioExteriorConstruccion != null
                    || comprobante.Complemento.INEConstruccion != null
                    || (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                    || (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)))
                {
                    // The condition above opens cfdi:Complemento only when at least one listed
                    // complement has content. VentaVehiculos and ComplementoDetallista are not in
                    // the list, so a comprobante whose only complement is VentaVehiculos gets no
                    // wrapper. Inside, complements follow a fixed order: implocal, nomina,
                    // nomina12, notariospublicos, vehiculousado, servicioparcial, cce, ine,
                    // pago10, leyendasFisc.
                    writer.WriteStartElement("cfdi:Complemento");

                    // Local taxes are written first inside the wrapper.
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        writer.WriteStartElement("implocal:ImpuestosLocales");

                        writer.WriteStartAttribute("version");
                        writer.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                        writer.WriteEndAttribute();

                        // The local totals use a fixed N2 format rather than the shared pattern.
                        // Each total is omitted only when its nullable value is null, so a total
                        // of 0 is still written as 0.00.
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                        {
                            writer.WriteStartAttribute("TotaldeRetenciones");
                            writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                        }

                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                        {
                            writer.WriteStartAttribute("TotaldeTraslados");
                            writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                            writer.WriteEndAttribute();
                        }

                        // RetencionesLocales is read without a null check and must be a list. Each
                        // entry writes a separate implocal:RetencionesLocales element, with no
                        // wrapper, carrying its tax name, rate and amount.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            foreach (RetencionLocalEntity a in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                writer.WriteStartElement("implocal:RetencionesLocales");

                                writer.WriteStartAttribute("ImpLocRetenido");
                                writer.WriteString(a.ImpLocRetenido.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TasadeRetencion");
                                // Local rates are fixed to two decimals as well, so 2.5 is written
                                // as 2.50 whatever CantidadDecimales is.
                                writer.WriteString(a.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("Importe");
                                writer.WriteString(a.Importe.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();


                                writer.WriteEndElement();
                            }
                        }

                        // TrasladosLocales follows the same shape as the local retentions: it must
                        // be a list, each entry becomes its own element, and rate and amount use
                        // N2.
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (TrasladoLocalEntity a in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                writer.WriteStartElement("implocal:TrasladosLocales");

                                writer.WriteStartAttribute("ImpLocTrasladado");
                                writer.WriteString(a.ImpLocTrasladado.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TasadeTraslado");
                                writer.WriteString(a.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("Importe");
                                writer.WriteString(a.Importe.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();


                                writer.WriteEndElement();
                            }
                        }

                        // Closes implocal:ImpuestosLocales before any payroll data.
                        writer.WriteEndElement();
                    }

                    // The 1.1 payroll complement is a single object, unlike the 1.2 collection
                    // below.
                    if (comprobante.Complemento.NominaEntity != null)
                    {
                        Entities.NominaEntity n = comprobante.Complemento.NominaEntity;

                        // Version is the only trimmed attribute of nomina:Nomina. The other string
                        // values are written as stored.
                        writer.WriteStartElement("nomina:Nomina");

                        writer.WriteStartAttribute("Version");
                        writer.WriteString(n.Version.Trim());
                        writer.WriteEndAttribute();

                        // RegistroPatronal, NumEmpleado and CURP are optional. TipoRegimen below
                        // is always written through ToString.
                        if (!string.IsNullOrEmpty(n.RegistroPatronal))
                        {
                            writer.WriteStartAttribute("RegistroPatronal");
                            writer.WriteString(n.RegistroPatronal);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.NumEmpleado))
                        {
                            writer.WriteStartAttribute("NumEmpleado");
                            writer.WriteString(n.NumEmpleado);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.Curp))
                        {
                            writer.WriteStartAttribute("CURP");
                            writer.WriteString(n.Curp);
                            writer.WriteEndAttribute();
                        }

                        writer.WriteStartAttribute("TipoRegimen");
                        writer.WriteString(n.TipoRegimen.ToString());
                        writer.WriteEndAttribute();

                        if (!string.IsNullOrEmpty(n.NumSeguridadSocial))
                        {
                            writer.WriteStartAttribute("NumSeguridadSocial");
                            writer.WriteString(n.NumSeguridadSocial);
                            writer.WriteEndAttribute();
                        }

                        // FechaPago, FechaInicialPago and FechaFinalPago are always written in
                        // yyyy-MM-dd form, so all three must hold meaningful dates.
                        writer.WriteStartAttribute("FechaPago");
                        writer.WriteString(n.FechaPago.ToString("yyyy-MM-dd"));
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("FechaInicialPago");
                        writer.WriteString(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("FechaFinalPago");
                        writer.WriteString(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                        writer.WriteEndAttribute();

                        // NumDiasPagados uses the shared pattern, so 15 days with N2 becomes
                        // 15.00. The 1.2 complement uses three decimals instead.
                        writer.WriteStartAttribute("NumDiasPagados");
                        writer.WriteString(n.NumDiasPagados.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        if (!string.IsNullOrEmpty(n.Departamento))
                        {
                            writer.WriteStartAttribute("Departamento");
                            writer.WriteString(n.Departamento);
                            writer.WriteEndAttribute();
                        }

                        // CLABE and Banco are optional. Their ToString calls return the same
                        // string values.
                        if (!string.IsNullOrEmpty(n.Clabe))
                        {
                            writer.WriteStartAttribute("CLABE");
                            writer.WriteString(n.Clabe.ToString());
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.Banco))
                        {
                            writer.WriteStartAttribute("Banco");
                            writer.WriteString(n.Banco.ToString());
                            writer.WriteEndAttribute();
                        }

                        // FechaInicioRelLaboral and Antiguedad are written without checks.
                        // Antiguedad uses its default ToString form.
                        writer.WriteStartAttribute("FechaInicioRelLaboral");
                        writer.WriteString(n.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("Antiguedad");
                        writer.WriteString(n.Antiguedad.ToString());
                        writer.WriteEndAttribute();

                        // Puesto, TipoContrato, TipoJornada and PeriodicidadPago are each optional
                        // and omitted when empty.
                        if (!string.IsNullOrEmpty(n.Puesto))
                        {
                            writer.WriteStartAttribute("Puesto");
                            writer.WriteString(n.Puesto);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.TipoContrato))
                        {
                            writer.WriteStartAttribute("TipoContrato");
                            writer.WriteString(n.TipoContrato);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.TipoJornada))
                        {
                            writer.WriteStartAttribute("TipoJornada");
                            writer.WriteString(n.TipoJornada);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(n.PeriodicidadPago))
                        {
                            writer.WriteStartAttribute("PeriodicidadPago");
                            writer.WriteString(n.PeriodicidadPago);
                            writer.WriteEndAttribute();
                        }

                        // The SalarioBaseCotApor attribute is read from the property
                        // SalarioBaseCotApoor and always written in the shared pattern.
                        writer.WriteStartAttribute("SalarioBaseCotApor");
                        writer.WriteString(n.SalarioBaseCotApoor.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        if (!string.IsNullOrEmpty(n.RiesgoPuesto))
                        {
                            writer.WriteStartAttribute("RiesgoPuesto");
                            writer.WriteString(n.RiesgoPuesto.ToString());
                            writer.WriteEndAttribute();
                        }

                        // SalarioDiarioIntegrado is always written. RiesgoPuesto above is
                        // optional.
                        writer.WriteStartAttribute("SalarioDiarioIntegrado");
                        writer.WriteString(n.SalarioDiarioIntegrado.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        // Percepciones are written only when the holder exists and its
                        // PersepcionEntity list has items, and that list must be non-null whenever
                        // the holder is set. TotalGravado and TotalExento come from the holder and
                        // are not recomputed from the items.
                        if (n.PercepcionesEntity != null && n.PercepcionesEntity.PersepcionEntity.Count > 0)
                        {
                            writer.WriteStartElement("nomina:Percepciones");

                            writer.WriteStartAttribute("TotalGravado");
                            writer.WriteString(n.PercepcionesEntity.TotalGravado.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("TotalExento");
                            writer.WriteString(n.PercepcionesEntity.TotalExento.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            // Each percepcion writes TipoPercepcion through ToString, optional
                            // Clave and Concepto, and both amounts in the shared pattern.
                            foreach (PercepcionEntity a in n.PercepcionesEntity.PersepcionEntity)
                            {
                                writer.WriteStartElement("nomina:Percepcion");

                                writer.WriteStartAttribute("TipoPercepcion");
                                writer.WriteString(a.TipoPercepcion.ToString());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(a.Clave))
                                {
                                    writer.WriteStartAttribute("Clave");
                                    writer.WriteString(a.Clave);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Concepto))
                                {
                                    writer.WriteStartAttribute("Concepto");
                                    writer.WriteString(a.Concepto);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("ImporteGravado");
                                writer.WriteString(a.ImporteGravado.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("ImporteExento");
                                writer.WriteString(a.ImporteExento.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }

                        // Deducciones mirror Percepciones: the holder must have a non-empty
                        // DeduccionEntity list, and its totals are copied as stored.
                        if (n.DeduccionesEntity != null && n.DeduccionesEntity.DeduccionEntity.Count > 0)
                        {
                            writer.WriteStartElement("nomina:Deducciones");

                            writer.WriteStartAttribute("TotalGravado");
                            writer.WriteString(n.DeduccionesEntity.TotalGravado.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("TotalExento");
                            writer.WriteString(n.DeduccionesEntity.TotalExento.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            // Each deduccion has the same shape as a percepcion: type, optional
                            // Clave and Concepto, taxed and exempt amounts.
                            foreach (DeduccionEntity a in n.DeduccionesEntity.DeduccionEntity)
                            {
                                writer.WriteStartElement("nomina:Deduccion");

                                writer.WriteStartAttribute("TipoDeduccion");
                                writer.WriteString(a.TipoDeduccion.ToString());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(a.Clave))
                                {
                                    writer.WriteStartAttribute("Clave");
                                    writer.WriteString(a.Clave);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Concepto))
                                {
                                    writer.WriteStartAttribute("Concepto");
                                    writer.WriteString(a.Concepto);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("ImporteGravado");
                                writer.WriteString(a.ImporteGravado.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("ImporteExento");
                                writer.WriteString(a.ImporteExento.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }

                        // Incapacidades get a wrapper plus one element per entry, and only when
                        // the list has items.
                        if (n.IncapacidadEntity != null && n.IncapacidadEntity.Count > 0)
                        {
                            writer.WriteStartElement("nomina:Incapacidades");

                            foreach (IncapacidadEntity a in n.IncapacidadEntity)
                            {
                                writer.WriteStartElement("nomina:Incapacidad");

                                writer.WriteStartAttribute("DiasIncapacidad");
                                // DiasIncapacidad uses the shared pattern here, so 3 days with N2
                                // becomes 3.00. The 1.2 block below writes plain ToString instead.
                                writer.WriteString(a.DiasIncapacidad.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TipoIncapacidad");
                                writer.WriteString(a.TipoIncapacidad.ToString());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("Descuento");
                                writer.WriteString(a.Descuento.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }

                        // Overtime in 1.1 hangs off the payroll itself. Dias and HorasExtra use
                        // plain ToString, while ImportePagado uses the shared pattern.
                        if (n.HorasExtraEntity != null && n.HorasExtraEntity.Count > 0)
                        {
                            writer.WriteStartElement("nomina:HorasExtras");

                            foreach (HoraExtraEntity a in n.HorasExtraEntity)
                            {
                                writer.WriteStartElement("nomina:HorasExtra");

                                writer.WriteStartAttribute("Dias");
                                writer.WriteString(a.Dias.ToString());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TipoHoras");
                                writer.WriteString(a.TipoHoras);
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("HorasExtra");
                                writer.WriteString(a.HorasExtra.ToString());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("ImportePagado");
                                writer.WriteString(a.ImportePagado.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }

                        // Closes nomina:Nomina before the 1.2 payroll entries.
                        writer.WriteEndElement();
                    }

                    // NominaEntity12 is a collection, and each entry becomes its own
                    // nomina12:Nomina inside the single cfdi:Complemento. An empty collection
                    // still opens the wrapper through the test above, yet writes no Nomina.
                    if (comprobante.Complemento.NominaEntity12 != null)
                    {
                        foreach (Entities.Complementos.Nomina12.NominaEntity p in comprobante.Complemento.NominaEntity12)
                        {
                            // n and p refer to the same entry. All reads below go through n.
                            Entities.Complementos.Nomina12.NominaEntity n = p;

                            writer.WriteStartElement("nomina12:Nomina");

                            // Version and TipoNomina are required and trimmed.
                            writer.WriteStartAttribute("Version");
                            writer.WriteString(n.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("TipoNomina");
                            writer.WriteString(n.TipoNomina.Trim());
                            writer.WriteEndAttribute();

                            // The three payment dates are always written in yyyy-MM-dd form, as in
                            // 1.1.
                            writer.WriteStartAttribute("FechaPago");
                            writer.WriteString(n.FechaPago.ToString("yyyy-MM-dd"));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("FechaInicialPago");
                            writer.WriteString(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("FechaFinalPago");
                            writer.WriteString(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                            writer.WriteEndAttribute();

                            // NumDiasPagados always uses three decimals regardless of
                            // CantidadDecimales, so 15 becomes 15.000 and 7.5 becomes 7.500.
                            writer.WriteStartAttribute("NumDiasPagados");
                            writer.WriteString(n.NumDiasPagados.ToString("N3").Replace(",", ""));
                            writer.WriteEndAttribute();

                            // Totals equal to zero are omitted, so a payroll with no deductions
                            // writes no TotalDeducciones. A negative total is still written.
                            if (n.TotalPercepciones != 0)
                            {
                                writer.WriteStartAttribute("TotalPercepciones");
                                writer.WriteString(n.TotalPercepciones.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            if (n.TotalDeducciones != 0)
                            {
                                writer.WriteStartAttribute("TotalDeducciones");
                                writer.WriteString(n.TotalDeducciones.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            if (n.TotalOtrosPagos != 0)
                            {
                                writer.WriteStartAttribute("TotalOtrosPagos");
                                writer.WriteString(n.TotalOtrosPagos.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            // The payroll emitter element is optional, and each of its three
                            // attributes is written only when non-empty.
                            if (n.Emisor != null)
                            {
                                writer.WriteStartElement("nomina12:Emisor");

                                if (!string.IsNullOrEmpty(n.Emisor.Curp))
                                {
                                    writer.WriteStartAttribute("Curp");
                                    writer.WriteString(n.Emisor.Curp);
                                    writer.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(n.Emisor.RegistroPatronal))
                                {
                                    writer.WriteStartAttribute("RegistroPatronal");
                                    writer.WriteString(n.Emisor.RegistroPatronal);
                                    writer.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(n.Emisor.RfcPatronOrigen))
                                {
                                    writer.WriteStartAttribute("RfcPatronOrigen");
                                    writer.WriteString(n.Emisor.RfcPatronOrigen);
                                    writer.WriteEndAttribute();
                                }

                                // EntidadSNCF requires OrigenRecurso, trimmed without a check, and
                                // always writes MontoRecursoPropio in the shared pattern.
                                if (n.Emisor.EntidadSNCF != null)
                                {
                                    writer.WriteStartElement("nomina12:EntidadSNCF");

                                    writer.WriteStartAttribute("OrigenRecurso");
                                    writer.WriteString(n.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("MontoRecursoPropio");
                                    writer.WriteString(n.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // The payroll receptor mixes optional and required attributes.
                            // FechaInicioRelLaboral, Antigüedad, TipoContrato, TipoRegimen,
                            // NumEmpleado, PeriodicidadPago and ClaveEntFed are written without
                            // presence checks.
                            if (n.Receptor != null)
                            {
                                writer.WriteStartElement("nomina12:Receptor");

                                if (!string.IsNullOrEmpty(n.Receptor.Curp))
                                {
                                    writer.WriteStartAttribute("Curp");
                                    writer.WriteString(n.Receptor.Curp.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.Receptor.NumSeguridadSocial))
                                {
                                    writer.WriteStartAttribute("NumSeguridadSocial");
                                    writer.WriteString(n.Receptor.NumSeguridadSocial.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("FechaInicioRelLaboral");
                                writer.WriteString(n.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                // Antigüedad is a string already in its final form. It is trimmed,
                                // not computed from the start date written above.
                                writer.WriteStartAttribute("Antigüedad");
                                writer.WriteString(n.Receptor.Antigüedad.Trim());
                                writer.WriteEndAttribute();

                                // TipoContrato is written untrimmed. NumEmpleado and
                                // PeriodicidadPago below are handled the same way.
                                writer.WriteStartAttribute("TipoContrato");
                                writer.WriteString(n.Receptor.TipoContrato);
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(n.Receptor.Sindicalizado))
                                {
                                    writer.WriteStartAttribute("Sindicalizado");
                                    writer.WriteString(n.Receptor.Sindicalizado);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.Receptor.TipoJornada))
                                {
                                    writer.WriteStartAttribute("TipoJornada");
                                    writer.WriteString(n.Receptor.TipoJornada.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // TipoRegimen is trimmed here, unlike the 1.1 block, which uses
                                // ToString on its own TipoRegimen.
                                writer.WriteStartAttribute("TipoRegimen");
                                writer.WriteString(n.Receptor.TipoRegimen.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("NumEmpleado");
                                writer.WriteString(n.Receptor.NumEmpleado);
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(n.Receptor.Departamento))
                                {
                                    writer.WriteStartAttribute("Departamento");
                                    writer.WriteString(n.Receptor.Departamento);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.Receptor.Puesto))
                                {
                                    writer.WriteStartAttribute("Puesto");
                                    writer.WriteString(n.Receptor.Puesto);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.Receptor.RiesgoPuesto))
                                {
                                    writer.WriteStartAttribute("RiesgoPuesto");
                                    writer.WriteString(n.Receptor.RiesgoPuesto.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("PeriodicidadPago");
                                writer.WriteString(n.Receptor.PeriodicidadPago);
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(n.Receptor.Banco))
                                {
                                    writer.WriteStartAttribute("Banco");
                                    writer.WriteString(n.Receptor.Banco.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.Receptor.CuentaBancaria))
                                {
                                    writer.WriteStartAttribute("CuentaBancaria");
                                    writer.WriteString(n.Receptor.CuentaBancaria.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // Both salary figures are omitted when zero and otherwise use the
                                // shared pattern.
                                if (n.Receptor.SalarioBaseCotApor != 0)
                                {
                                    writer.WriteStartAttribute("SalarioBaseCotApor");
                                    writer.WriteString(n.Receptor.SalarioBaseCotApor.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                if (n.Receptor.SalarioDiarioIntegrado != 0)
                                {
                                    writer.WriteStartAttribute("SalarioDiarioIntegrado");
                                    writer.WriteString(n.Receptor.SalarioDiarioIntegrado.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                // ClaveEntFed is required and trimmed, so it must be set on every
                                // payroll receptor.
                                writer.WriteStartAttribute("ClaveEntFed");
                                writer.WriteString(n.Receptor.ClaveEntFed.Trim());
                                writer.WriteEndAttribute();

                                // Each subcontracting entry becomes a nomina12:SubContratacion
                                // directly inside the receptor, with no wrapper. PorcentajeTiempo
                                // uses the shared pattern, so 50 with N2 becomes 50.00.
                                if (n.Receptor.SubContrataciones != null && n.Receptor.SubContrataciones.Count > 0)
                                {
                                    foreach (var sc in n.Receptor.SubContrataciones)
                                    {
                                        writer.WriteStartElement("nomina12:SubContratacion");

                                        writer.WriteStartAttribute("RfcLabora");
                                        writer.WriteString(sc.RfcLabora.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("PorcentajeTiempo");
                                        writer.WriteString(sc.PorcentajeTiempo.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }
                                }

                                // Closes nomina12:Receptor, including any subcontracting children.
                                writer.WriteEndElement();
                            }

                            // 1.2 percepciones require the holder and a non-empty Percepciones
                            // list, which must be non-null whenever the holder exists.
                            if (n.Percepciones != null && n.Percepciones.Percepciones.Count > 0)
                            {
                                writer.WriteStartElement("nomina12:Percepciones");

                                // The three category totals are each omitted when zero, while
                                // TotalGravado and TotalExento are always written.
                                if (n.Percepciones.TotalSueldos != 0)
                                {
                                    writer.WriteStartAttribute("TotalSueldos");
                                    writer.WriteString(n.Percepciones.TotalSueldos.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                if (n.Percepciones.TotalSeparacionIndemnizacion != 0)
                                {
                                    writer.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                    writer.WriteString(n.Percepciones.TotalSeparacionIndemnizacion.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                if (n.Percepciones.TotalJubilacionPensionRetiro != 0)
                                {
                                    writer.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                    writer.WriteString(n.Percepciones.TotalJubilacionPensionRetiro.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("TotalGravado");
                                writer.WriteString(n.Percepciones.TotalGravado.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TotalExento");
                                writer.WriteString(n.Percepciones.TotalExento.ToString(decimalAux).Replace(",", ""));
                                writer.WriteEndAttribute();

                                // Unlike 1.1, Clave and Concepto are written here without presence
                                // checks.
                                foreach (var a in n.Percepciones.Percepciones)
                                {
                                    writer.WriteStartElement("nomina12:Percepcion");

                                    writer.WriteStartAttribute("TipoPercepcion");
                                    writer.WriteString(a.TipoPercepcion.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Clave");
                                    writer.WriteString(a.Clave);
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Concepto");
                                    writer.WriteString(a.Concepto);
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("ImporteGravado");
                                    writer.WriteString(a.ImporteGravado.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("ImporteExento");
                                    writer.WriteString(a.ImporteExento.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    // AccionesOTitulos, when present, always writes both of its
                                    // values in the shared pattern.
                                    if (a.AccionesOTitulos != null)
                                    {
                                        writer.WriteStartElement("nomina12:AccionesOTitulos");

                                        writer.WriteStartAttribute("ValorMercado");
                                        writer.WriteString(a.AccionesOTitulos.ValorMercado.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("PrecioAlOtorgarse");
                                        writer.WriteString(a.AccionesOTitulos.PrecioAlOtorgarse.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    // In 1.2, overtime hangs off each percepcion rather than the
                                    // payroll, with one nomina12:HorasExtra per entry and no
                                    // wrapper.
                                    if (a.HorasExtra != null && a.HorasExtra.Count > 0)
                                    {
                                        foreach (var he in a.HorasExtra)
                                        {
                                            writer.WriteStartElement("nomina12:HorasExtra");

                                            writer.WriteStartAttribute("Dias");
                                            writer.WriteString(he.Dias.ToString());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("TipoHoras");
                                            writer.WriteString(he.TipoHoras);
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("HorasExtra");
                                            writer.WriteString(he.HorasExtra.ToString());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("ImportePagado");
                                            writer.WriteString(he.ImportePagado.ToString(decimalAux).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }
                                    }

                                    // Closes this nomina12:Percepcion after its optional children.
                                    writer.WriteEndElement();
                                }

                                // Retirement data follows the percepcion list inside Percepciones.
                                // Its three payment amounts are omitted when zero, and the two
                                // income amounts are always written.
                                if (n.Percepciones.JubilacionPensionRetiro != null)
                                {
                                    writer.WriteStartElement("nomina12:JubilacionPensionRetiro");

                                    if (n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                    {
                                        writer.WriteStartAttribute("TotalUnaExhibicion");
                                        writer.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                    {
                                        writer.WriteStartAttribute("TotalParcialidad");
                                        writer.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                    {
                                        writer.WriteStartAttribute("MontoDiario");
                                        writer.WriteString(n.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteStartAttribute("IngresoAcumulable");
                                    writer.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("IngresoNoAcumulable");
                                    writer.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                // Severance data always writes all five of its values once the
                                // object exists.
                                if (n.Percepciones.SeparacionIndemnizacion != null)
                                {
                                    writer.WriteStartElement("nomina12:SeparacionIndemnizacion");

                                    writer.WriteStartAttribute("TotalPagado");
                                    writer.WriteString(n.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("NumAñosServicio");
                                    // NumAñosServicio uses plain ToString. The comma removal only
                                    // changes the text if that form contains a comma.
                                    writer.WriteString(n.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("UltimoSueldoMensOrd");
                                    writer.WriteString(n.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("IngresoAcumulable");
                                    writer.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("IngresoNoAcumulable");
                                    writer.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                // Closes nomina12:Percepciones after the optional retirement and
                                // severance children.
                                writer.WriteEndElement();
                            }

                            // 1.2 deductions need a non-empty Deducciones list. Each totals
                            // attribute is omitted when zero.
                            if (n.Deducciones != null && n.Deducciones.Deducciones.Count > 0)
                            {
                                writer.WriteStartElement("nomina12:Deducciones");

                                if (n.Deducciones.TotalOtrasDeducciones != 0)
                                {
                                    writer.WriteStartAttribute("TotalOtrasDeducciones");
                                    writer.WriteString(n.Deducciones.TotalOtrasDeducciones.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                if (n.Deducciones.TotalImpuestosRetenidos != 0)
                                {
                                    writer.WriteStartAttribute("TotalImpuestosRetenidos");
                                    writer.WriteString(n.Deducciones.TotalImpuestosRetenidos.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                // Every nomina12:Deduccion writes all four attributes without
                                // checks, so Clave and Concepto must be set on each entry.
                                foreach (var a in n.Deducciones.Deducciones)
                                {
                                    writer.WriteStartElement("nomina12:Deduccion");

                                    writer.WriteStartAttribute("TipoDeduccion");
                                    writer.WriteString(a.TipoDeduccion.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Clave");
                                    writer.WriteString(a.Clave);
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Concepto");
                                    writer.WriteString(a.Concepto);
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(a.Importe.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // Other payments get a wrapper only when the list has items. Clave and
                            // Concepto go through ToString and are written without checks.
                            if (n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                            {
                                writer.WriteStartElement("nomina12:OtrosPagos");

                                foreach (var a in n.OtrosPagos)
                                {
                                    writer.WriteStartElement("nomina12:OtroPago");

                                    writer.WriteStartAttribute("TipoOtroPago");
                                    writer.WriteString(a.TipoOtroPago.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Clave");
                                    writer.WriteString(a.Clave.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Concepto");
                                    writer.WriteString(a.Concepto.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(a.Importe.ToString(decimalAux).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    // SubsidioAlEmpleo and CompensacionSaldosAFavor are
                                    // independent optional children, and one OtroPago can carry
                                    // both.
                                    if (a.SubsidioAlEmpleo != null)
                                    {
                                        writer.WriteStartElement("nomina12:SubsidioAlEmpleo");

                                        writer.WriteStartAttribute("SubsidioCausado");
                                        writer.WriteString(a.SubsidioAlEmpleo.SubsidioCausado.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    if (a.CompensacionSaldosAFavor != null)
                                    {
                                        writer.WriteStartElement("nomina12:CompensacionSaldosAFavor");

                                        writer.WriteStartAttribute("SaldoAFavor");
                                        writer.WriteString(a.CompensacionSaldosAFavor.SaldoAFavor.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        // Año uses plain ToString, while the two balances use the
                                        // shared pattern.
                                        writer.WriteStartAttribute("Año");
                                        writer.WriteString(a.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("RemanenteSalFav");
                                        writer.WriteString(a.CompensacionSaldosAFavor.RemanenteSalFav.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // 1.2 disability entries write DiasIncapacidad in plain ToString form
                            // and omit ImporteMonetario when it is zero.
                            if (n.Incapacidades != null && n.Incapacidades.Count > 0)
                            {
                                writer.WriteStartElement("nomina12:Incapacidades");

                                foreach (var a in n.Incapacidades)
                                {
                                    writer.WriteStartElement("nomina12:Incapacidad");

                                    writer.WriteStartAttribute("DiasIncapacidad");
                                    writer.WriteString(a.DiasIncapacidad.ToString().Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("TipoIncapacidad");
                                    writer.WriteString(a.TipoIncapacidad.ToString());
                                    writer.WriteEndAttribute();

                                    if (a.ImporteMonetario != 0)
                                    {
                                        writer.WriteStartAttribute("ImporteMonetario");
                                        writer.WriteString(a.ImporteMonetario.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes this nomina12:Nomina. The loop then writes the next payroll
                            // entry, if any.
                            writer.WriteEndElement();
                        }

                    }

                    // The notary complement starts with its version and a DescInmuebles wrapper.
                    if (comprobante.Complemento.NotariosPublicosEntity != null)
                    {
                        Entities.NotariosPublicosEntity.NotariosPublicosEntity n = comprobante.Complemento.NotariosPublicosEntity;

                        writer.WriteStartElement("notariospublicos:NotariosPublicos");

                        writer.WriteStartAttribute("Version");
                        writer.WriteString(n.Version.Trim());
                        writer.WriteEndAttribute();

                        // The DescInmuebles wrapper is written even when the list is null or
                        // empty, in which case it stays empty. Every property field inside it is
                        // optional.
                        writer.WriteStartElement("notariospublicos:DescInmuebles");

                        if (n.DescInmuebles != null && n.DescInmuebles.Count > 0)
                        {
                            foreach (Entities.NotariosPublicosEntity.DescInmueble a in n.DescInmuebles)
                            {
                                writer.WriteStartElement("notariospublicos:DescInmueble");
                                if (!string.IsNullOrEmpty(a.TipoInmueble))
                                {
                                    writer.WriteStartAttribute("TipoInmueble");
                                    writer.WriteString(a.TipoInmueble.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Calle))
                                {
                                    writer.WriteStartAttribute("Calle");
                                    writer.WriteString(a.Calle.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.NoExterior))
                                {
                                    writer.WriteStartAttribute("NoExterior");
                                    writer.WriteString(a.NoExterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.NoInterior))
                                {
                                    writer.WriteStartAttribute("NoInterior");
                                    writer.WriteString(a.NoInterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Colonia))
                                {
                                    writer.WriteStartAttribute("Colonia");
                                    writer.WriteString(a.Colonia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Localidad))
                                {
                                    writer.WriteStartAttribute("Localidad");
                                    writer.WriteString(a.Localidad.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Referencia))
                                {
                                    writer.WriteStartAttribute("Referencia");
                                    writer.WriteString(a.Referencia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Municipio))
                                {
                                    writer.WriteStartAttribute("Municipio");
                                    writer.WriteString(a.Municipio.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Estado))
                                {
                                    writer.WriteStartAttribute("Estado");
                                    writer.WriteString(a.Estado.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.Pais))
                                {
                                    writer.WriteStartAttribute("Pais");
                                    writer.WriteString(a.Pais.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(a.CodigoPostal))
                                {
                                    writer.WriteStartAttribute("CodigoPostal");
                                    writer.WriteString(a.CodigoPostal.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }
                        }
                        // Closes DescInmuebles before the operation, notary, seller and buyer
                        // sections.
                        writer.WriteEndElement();



                        // DatosOeracion supplies the notariospublicos:DatosOperacion element.
                        // FechaInstNotarial, MontoOperacion, Subtotal and IVA are always written,
                        // the amounts in the shared pattern.
                        if (n.DatosOeracion != null)
                        {
                            writer.WriteStartElement("notariospublicos:DatosOperacion");

                            // NumInstrumentoNotarial is turned into text with Convert.ToString,
                            // and the attribute is skipped only when that text is empty.
                            if (!string.IsNullOrEmpty(Convert.ToString(n.DatosOeracion.NumInstrumentoNotarial)))
                            {
                                writer.WriteStartAttribute("NumInstrumentoNotarial");
                                writer.WriteString(Convert.ToString(n.DatosOeracion.NumInstrumentoNotarial));
                                writer.WriteEndAttribute();
                            }

                            writer.WriteStartAttribute("FechaInstNotarial");
                            writer.WriteString(n.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("MontoOperacion");
                            writer.WriteString(n.DatosOeracion.MontoOperacion.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("Subtotal");
                            writer.WriteString(n.DatosOeracion.Subtotal.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("IVA");
                            writer.WriteString(n.DatosOeracion.IVA.ToString(decimalAux).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteEndElement();
                        }

                        // Notary details are optional as a group. NumNotaria uses the same
                        // Convert.ToString emptiness test as the instrument number.
                        if (n.DatosNotario != null)
                        {
                            writer.WriteStartElement("notariospublicos:DatosNotario");

                            if (!string.IsNullOrEmpty(n.DatosNotario.CURP))
                            {
                                writer.WriteStartAttribute("CURP");
                                writer.WriteString(n.DatosNotario.CURP);
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(Convert.ToString(n.DatosNotario.NumNotaria)))
                            {
                                writer.WriteStartAttribute("NumNotaria");
                                writer.WriteString(Convert.ToString(n.DatosNotario.NumNotaria));
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.DatosNotario.EntidadFederativa))
                            {
                                writer.WriteStartAttribute("EntidadFederativa");
                                writer.WriteString(n.DatosNotario.EntidadFederativa);
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.DatosNotario.Adscripcion))
                            {
                                writer.WriteStartAttribute("Adscripcion");
                                writer.WriteString(n.DatosNotario.Adscripcion);
                                writer.WriteEndAttribute();
                            }
                            writer.WriteEndElement();
                        }

                        // CoproSocConyugalE is always written for the seller side and falls back
                        // to No when empty, so the attribute is present even if the caller left it
                        // blank.
                        if (n.DatosEnajenante != null)
                        {
                            writer.WriteStartElement("notariospublicos:DatosEnajenante");
                            writer.WriteStartAttribute("CoproSocConyugalE");

                            if (!string.IsNullOrEmpty(n.DatosEnajenante.CoproSocConyugalE))
                            {
                                writer.WriteString(n.DatosEnajenante.CoproSocConyugalE);
                            }
                            else
                            {
                                writer.WriteString("No");
                            }

                            writer.WriteEndAttribute();

                            // A single seller is optional, and each of its name, RFC and CURP
                            // attributes is skipped when empty.
                            if (n.DatosEnajenante.DatosUnEnajenante != null)
                            {
                                writer.WriteStartElement("notariospublicos:DatosUnEnajenante");
                                if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.Nombre))
                                {
                                    writer.WriteStartAttribute("Nombre");
                                    writer.WriteString(n.DatosEnajenante.DatosUnEnajenante.Nombre);
                                    writer.WriteEndAttribute();
                                }


                                if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                {
                                    writer.WriteStartAttribute("ApellidoPaterno");
                                    writer.WriteString(n.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                {
                                    writer.WriteStartAttribute("ApellidoMaterno");
                                    writer.WriteString(n.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.RFC))
                                {
                                    writer.WriteStartAttribute("RFC");
                                    writer.WriteString(n.DatosEnajenante.DatosUnEnajenante.RFC);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.CURP))
                                {
                                    writer.WriteStartAttribute("CURP");

                                    writer.WriteString(n.DatosEnajenante.DatosUnEnajenante.CURP);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // Co-owner sellers get a plural wrapper, DatosEnajenantesCopSC, with
                            // one singular DatosEnajenanteCopSC per entry. The wrapper appears
                            // only when the list has items.
                            if (n.DatosEnajenante.DatosEnajenanteCopSC != null && n.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                            {
                                writer.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");

                                foreach (Entities.NotariosPublicosEntity.DatosEnajenanteCopSC a in n.DatosEnajenante.DatosEnajenanteCopSC)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");

                                    if (!string.IsNullOrEmpty(a.Nombre))
                                    {
                                        writer.WriteStartAttribute("Nombre");
                                        writer.WriteString(a.Nombre);
                                        writer.WriteEndAttribute();
                                    }


                                    if (!string.IsNullOrEmpty(a.ApellidoPaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoPaterno");
                                        writer.WriteString(a.ApellidoPaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.ApellidoMaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoMaterno");
                                        writer.WriteString(a.ApellidoMaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.RFC))
                                    {
                                        writer.WriteStartAttribute("RFC");
                                        writer.WriteString(a.RFC);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.CURP))
                                    {
                                        writer.WriteStartAttribute("CURP");

                                        writer.WriteString(a.CURP);
                                        writer.WriteEndAttribute();
                                    }

                                    // Porcentaje is formatted with the shared pattern and stripped
                                    // of commas before the emptiness test, so for 50 with N2 the
                                    // test sees 50.00 and the attribute is written.
                                    if (!string.IsNullOrEmpty(a.Porcentaje.ToString(decimalAux).Replace(",", "")))
                                    {
                                        writer.WriteStartAttribute("Porcentaje");
                                        writer.WriteString(a.Porcentaje.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }
                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes DatosEnajenante after any single-seller and co-owner
                            // children.
                            writer.WriteEndElement();
                        }

                        // On the buyer side, CoproSocConyugalE has no default: it is simply
                        // omitted when empty, unlike the seller's No fallback.
                        if (n.DatosAdquiriente != null)
                        {
                            writer.WriteStartElement("notariospublicos:DatosAdquiriente");

                            if (!string.IsNullOrEmpty(n.DatosAdquiriente.CoproSocConyugalE))
                            {
                                writer.WriteStartAttribute("CoproSocConyugalE");
                                writer.WriteString(n.DatosAdquiriente.CoproSocConyugalE);
                                writer.WriteEndAttribute();
                            }

                            // A single buyer follows the same optional-attribute rules as a single
                            // seller.
                            if (n.DatosAdquiriente.DatosUnAdquiriente != null)
                            {
                                writer.WriteStartElement("notariospublicos:DatosUnAdquiriente");

                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                {
                                    writer.WriteStartAttribute("Nombre");
                                    writer.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                    writer.WriteEndAttribute();
                                }


                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                {
                                    writer.WriteStartAttribute("ApellidoPaterno");
                                    writer.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                {
                                    writer.WriteStartAttribute("ApellidoMaterno");
                                    writer.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                {
                                    writer.WriteStartAttribute("RFC");
                                    writer.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                {
                                    writer.WriteStartAttribute("CURP");

                                    writer.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // Co-owner buyers use the wrapper DatosAdquirientesCopSC and the
                            // element DatosAdquirienteCopSC, built with the same per-entry rules
                            // as the sellers.
                            if (n.DatosAdquiriente.DatosAdquirientesCopSC != null && n.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                            {
                                writer.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");

                                foreach (Entities.NotariosPublicosEntity.DatosAdquirientesCopSC a in n.DatosAdquiriente.DatosAdquirientesCopSC)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");

                                    if (!string.IsNullOrEmpty(a.Nombre))
                                    {
                                        writer.WriteStartAttribute("Nombre");
                                        writer.WriteString(a.Nombre);
                                        writer.WriteEndAttribute();
                                    }


                                    if (!string.IsNullOrEmpty(a.ApellidoPaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoPaterno");
                                        writer.WriteString(a.ApellidoPaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.ApellidoMaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoMaterno");
                                        writer.WriteString(a.ApellidoMaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.RFC))
                                    {
                                        writer.WriteStartAttribute("RFC");
                                        writer.WriteString(a.RFC);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(a.CURP))
                                    {
                                        writer.WriteStartAttribute("CURP");

                                        writer.WriteString(a.CURP);
                                        writer.WriteEndAttribute();
                                    }

                                    // As for sellers, the buyer Porcentaje is tested after
                                    // formatting, so for a number such as 25 with N2 the test sees
                                    // 25.00 and the attribute is written.
                                    if (!string.IsNullOrEmpty(a.Porcentaje.ToString(decimalAux).Replace(",", "")))
                                    {
                                        writer.WriteStartAttribute("Porcentaje");
                                        writer.WriteString(a.Porcentaje.ToString(decimalAux).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }
                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }

                        // Closes notariospublicos:NotariosPublicos.
                        writer.WriteEndElement();
                    }

                    // Used-vehicle attributes are mostly lower camel case, apart from Version and
                    // NIV. montoAdquisicion, montoEnajenacion, claveVehicular, marca, tipo, modelo
                    // and valor are written without checks.
                    if (comprobante.Complemento.VehiculoUsado != null)
                    {
                        Entities.Complementos.VehiculoUsadoEntity vh = comprobante.Complemento.VehiculoUsado;

                        writer.WriteStartElement("vehiculousado:VehiculoUsado");

                        writer.WriteStartAttribute("Version");
                        writer.WriteString(vh.Version.Trim());
                        writer.WriteEndAttribute();

                        // Both purchase and sale amounts use the shared pattern, so 85000 with N2
                        // becomes 85000.00 once the comma is removed.
                        writer.WriteStartAttribute("montoAdquisicion");
                        writer.WriteString(vh.MontoAdquisicion.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("montoEnajenacion");
                        writer.WriteString(vh.MontoEnajenacion.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("claveVehicular");
                        writer.WriteString(vh.ClaveVehicular);
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("marca");
                        writer.WriteString(vh.Marca);
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("tipo");
                        writer.WriteString(vh.Tipo);
                        writer.WriteEndAttribute();

                        writer.WriteStartAttribute("modelo");
                        writer.WriteString(vh.Modelo);
                        writer.WriteEndAttribute();

                        // numeroMotor, numeroSerie and NIV are each optional and written
                        // untrimmed.
                        if (!string.IsNullOrEmpty(vh.NumeroMotor))
                        {
                            writer.WriteStartAttribute("numeroMotor");
                            writer.WriteString(vh.NumeroMotor);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(vh.NumeroSerie))
                        {
                            writer.WriteStartAttribute("numeroSerie");
                            writer.WriteString(vh.NumeroSerie);
                            writer.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(vh.NIV))
                        {
                            writer.WriteStartAttribute("NIV");
                            writer.WriteString(vh.NIV);
                            writer.WriteEndAttribute();
                        }

                        writer.WriteStartAttribute("valor");
                        writer.WriteString(vh.Valor.ToString(decimalAux).Replace(",", ""));
                        writer.WriteEndAttribute();

                        // The customs child follows the same rule as in the sale complement: it
                        // needs AduanaNumero, writes AduanaFecha as yyyy-MM-dd and has an optional
                        // aduana.
                        if (!string.IsNullOrEmpty(vh.AduanaNumero))
                        {
                            writer.WriteStartElement("vehiculousado:InformacionAduanera");

                            writer.WriteStartAttribute("numero");
                            writer.WriteString(vh.AduanaNumero);
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("fecha");
                            writer.WriteString(vh.AduanaFecha.ToString("yyyy-MM-dd"));
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(vh.Aduana))
                            {
                                writer.WriteStartAttribute("aduana");
                                writer.WriteString(vh.Aduana);
                                writer.WriteEndAttribute();
                            }

                            writer.WriteEndElement();
                        }

                        writer.WriteEndElement();
                    }

                    // ServiciosParcialesContruccion is a collection, and each entry writes one
                    // servicioparcial:parcialesconstruccion with a required Version and
                    // NumPerLicoAut.
                    if (comprobante.Complemento.ServiciosParcialesContruccion != null)
                    {
                        foreach (CLS_ServiciosParcialesEntity sp in comprobante.Complemento.ServiciosParcialesContruccion)
                        {
                            writer.WriteStartElement("servicioparcial:parcialesconstruccion");

                            writer.WriteStartAttribute("Version");
                            writer.WriteString(sp.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("NumPerLicoAut");
                            writer.WriteString(sp.NumPerLicoAut.Trim());
                            writer.WriteEndAttribute();

                            // The Complemento tests here repeat what the enclosing blocks already
                            // ensured, so only sp.Inmueble decides whether Inmueble appears. Once
                            // it does, Calle, Municipio, Estado and CodigoPostal are required.
                            if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null && sp.Inmueble != null)
                            {
                                writer.WriteStartElement("servicioparcial:Inmueble");

                                writer.WriteStartAttribute("Calle");
                                writer.WriteString(sp.Inmueble.Calle.Trim());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(sp.Inmueble.NoExterior))
                                {
                                    writer.WriteStartAttribute("NoExterior");
                                    writer.WriteString(sp.Inmueble.NoExterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(sp.Inmueble.NoInterior))
                                {
                                    writer.WriteStartAttribute("NoInterior");
                                    writer.WriteString(sp.Inmueble.NoInterior.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(sp.Inmueble.Colonia))
                                {
                                    writer.WriteStartAttribute("Colonia");
                                    writer.WriteString(sp.Inmueble.Colonia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(sp.Inmueble.Localidad))
                                {
                                    writer.WriteStartAttribute("Localidad");
                                    writer.WriteString(sp.Inmueble.Localidad.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(sp.Inmueble.Referencia))
                                {
                                    writer.WriteStartAttribute("Referencia");
                                    writer.WriteString(sp.Inmueble.Referencia.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("Municipio");
                                writer.WriteString(sp.Inmueble.Municipio.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("Estado");
                                writer.WriteString(sp.Inmueble.Estado.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("CodigoPostal");
                                writer.WriteString(sp.Inmueble.CodigoPostal.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }
                    }

                    // Each comercio exterior entry becomes one cce:ComercioExterior with a
                    // required Version and TipoOperacion.
                    if (comprobante.Complemento.ComercioExteriorConstruccion != null)
                    {
                        foreach (CLS_ComercioExteriorEntity comercio in comprobante.Complemento.ComercioExteriorConstruccion)
                        {
                            writer.WriteStartElement("cce:ComercioExterior");

                            writer.WriteStartAttribute("Version");
                            writer.WriteString(comercio.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("TipoOperacion");
                            writer.WriteString(comercio.TipoOperacion.Trim());
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(comercio.ClaveDePedimento))
                            {
                                writer.WriteStartAttribute("ClaveDePedimento");
                                writer.WriteString(comercio.ClaveDePedimento.Trim());
                                writer.WriteEndAttribute();
                            }

                            // CertificadoOrigen and Subdivision are written through ToString
                            // whenever they are non-null.
                            if (comercio.CertificadoOrigen != null)
                            {
                                writer.WriteStartAttribute("CertificadoOrigen");
                                writer.WriteString(comercio.CertificadoOrigen.ToString());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(comercio.NumCertificadoOrigen))
                            {
                                writer.WriteStartAttribute("NumCertificadoOrigen");
                                writer.WriteString(comercio.NumCertificadoOrigen.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(comercio.NumeroExportadorConfiable))
                            {
                                writer.WriteStartAttribute("NumeroExportadorConfiable");
                                writer.WriteString(comercio.NumeroExportadorConfiable.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(comercio.Incoterm))
                            {
                                writer.WriteStartAttribute("Incoterm");
                                writer.WriteString(comercio.Incoterm.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (comercio.Subdivision != null)
                            {
                                writer.WriteStartAttribute("Subdivision");
                                writer.WriteString(comercio.Subdivision.ToString());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(comercio.Observaciones))
                            {
                                writer.WriteStartAttribute("Observaciones");
                                writer.WriteString(comercio.Observaciones.Trim());
                                writer.WriteEndAttribute();
                            }

                            // TipoCambioUSD uses plain ToString with commas removed, keeping its
                            // stored digits, while TotalUSD below is fixed to N2. Both are omitted
                            // when zero.
                            if (comercio.TipoCambioUSD != 0)
                            {
                                writer.WriteStartAttribute("TipoCambioUSD");
                                writer.WriteString(comercio.TipoCambioUSD.ToString().Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            if (comercio.TotalUSD != 0)
                            {
                                writer.WriteStartAttribute("TotalUSD");
                                writer.WriteString(comercio.TotalUSD.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();
                            }

                            // The emitter element depends on Curp differing from the empty string.
                            // A null Curp passes this test but fails the inner one, leaving an
                            // empty cce:Emisor.
                            if (comercio.Emisor != null && comercio.Emisor.Curp != "")
                            {
                                writer.WriteStartElement("cce:Emisor");

                                if (!string.IsNullOrEmpty(comercio.Emisor.Curp))
                                {
                                    writer.WriteStartAttribute("Curp");
                                    writer.WriteString(comercio.Emisor.Curp.Trim());
                                    writer.WriteEndAttribute();
                                }
                                writer.WriteEndElement();
                            }

                            // cce:Receptor is always written for each entry, and NumRegIdTrib is
                            // trimmed without a check, so comercio.Receptor and its NumRegIdTrib
                            // must be set.
                            writer.WriteStartElement("cce:Receptor");

                            if (!string.IsNullOrEmpty(comercio.Receptor.Curp))
                            {
                                writer.WriteStartAttribute("Curp");
                                writer.WriteString(comercio.Receptor.Curp.Trim());
                                writer.WriteEndAttribute();
                            }

                            writer.WriteStartAttribute("NumRegIdTrib");
                            writer.WriteString(comercio.Receptor.NumRegIdTrib.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteEndElement();

                            // Destinatario is written when any of NumRegIdTrib, Rfc, Curp or
                            // Nombre differs from the empty string, or the street does, and null
                            // counts as different. Domicilio is dereferenced in this test, so it
                            // must be non-null whenever Destinatario is.
                            if (comercio.Destinatario != null && ((comercio.Destinatario.NumRegIdTrib != "" || comercio.Destinatario.Rfc != "" || comercio.Destinatario.Curp != "" || comercio.Destinatario.Nombre != "") || comercio.Destinatario.Domicilio.Calle != ""))
                            {
                                writer.WriteStartElement("cce:Destinatario");

                                if (!string.IsNullOrEmpty(comercio.Destinatario.NumRegIdTrib))
                                {
                                    writer.WriteStartAttribute("NumRegIdTrib");
                                    writer.WriteString(comercio.Destinatario.NumRegIdTrib.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(comercio.Destinatario.Rfc))
                                {
                                    writer.WriteStartAttribute("Rfc");
                                    writer.WriteString(comercio.Destinatario.Rfc.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(comercio.Destinatario.Curp))
                                {
                                    writer.WriteStartAttribute("Curp");
                                    writer.WriteString(comercio.Destinatario.Curp.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(comercio.Destinatario.Nombre))
                                {
                                    writer.WriteStartAttribute("Nombre");
                                    writer.WriteString(comercio.Destinatario.Nombre.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // The address is nested only when Calle is not the empty string.
                                // Estado, Pais and CodigoPostal are then required.
                                if (comercio.Destinatario.Domicilio.Calle != "")
                                {
                                    writer.WriteStartElement("cce:Domicilio");

                                    writer.WriteStartAttribute("Calle");
                                    writer.WriteString(comercio.Destinatario.Domicilio.Calle.Trim());
                                    writer.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.NumeroExterior))
                                    {
                                        writer.WriteStartAttribute("NumeroExterior");
                                        writer.WriteString(comercio.Destinatario.Domicilio.NumeroExterior.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.NumeroInterior))
                                    {
                                        writer.WriteStartAttribute("NumeroInterior");
                                        writer.WriteString(comercio.Destinatario.Domicilio.NumeroInterior.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.Colonia))
                                    {
                                        writer.WriteStartAttribute("Colonia");
                                        writer.WriteString(comercio.Destinatario.Domicilio.Colonia.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.Localidad))
                                    {
                                        writer.WriteStartAttribute("Localidad");
                                        writer.WriteString(comercio.Destinatario.Domicilio.Localidad.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.Referencia))
                                    {
                                        writer.WriteStartAttribute("Referencia");
                                        writer.WriteString(comercio.Destinatario.Domicilio.Referencia.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(comercio.Destinatario.Domicilio.Municipio))
                                    {
                                        writer.WriteStartAttribute("Municipio");
                                        writer.WriteString(comercio.Destinatario.Domicilio.Municipio.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteStartAttribute("Estado");
                                    writer.WriteString(comercio.Destinatario.Domicilio.Estado.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Pais");
                                    writer.WriteString(comercio.Destinatario.Domicilio.Pais.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("CodigoPostal");
                                    writer.WriteString(comercio.Destinatario.Domicilio.CodigoPostal.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // Mercancias gets its wrapper only when the list has items.
                            // NoIdentificacion is required on each mercancia.
                            if (comercio.Mercancias != null && comercio.Mercancias.Count > 0)
                            {
                                writer.WriteStartElement("cce:Mercancias");

                                foreach (CLS_Mercancia merca in comercio.Mercancias)
                                {
                                    writer.WriteStartElement("cce:Mercancia");

                                    writer.WriteStartAttribute("NoIdentificacion");
                                    writer.WriteString(merca.NoIdentificacion.Trim());
                                    writer.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(merca.FraccionArancelaria))
                                    {
                                        writer.WriteStartAttribute("FraccionArancelaria");
                                        writer.WriteString(merca.FraccionArancelaria.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // CantidadAduana and ValorUnitarioAduana use plain ToString
                                    // and are omitted when zero. ValorDolares is always written
                                    // with two decimals.
                                    if (merca.CantidadAduana != 0)
                                    {
                                        writer.WriteStartAttribute("CantidadAduana");
                                        writer.WriteString(merca.CantidadAduana.ToString().Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(merca.UnidadAduana))
                                    {
                                        writer.WriteStartAttribute("UnidadAduana");
                                        writer.WriteString(merca.UnidadAduana.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (merca.ValorUnitarioAduana != 0)
                                    {
                                        writer.WriteStartAttribute("ValorUnitarioAduana");
                                        writer.WriteString(merca.ValorUnitarioAduana.ToString().Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteStartAttribute("ValorDolares");
                                    writer.WriteString(merca.ValorDolares.ToString("N2").Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    // DescripcionesEspecificas is enumerated without a null check,
                                    // so every mercancia needs a list, even an empty one. Each
                                    // entry writes one element with a required Marca.
                                    foreach (var des in merca.DescripcionesEspecificas)
                                    {
                                        writer.WriteStartElement("cce:DescripcionesEspecificas");

                                        writer.WriteStartAttribute("Marca");
                                        writer.WriteString(des.Marca.Trim());
                                        writer.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(des.Modelo))
                                        {
                                            writer.WriteStartAttribute("Modelo");
                                            writer.WriteString(des.Modelo.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(des.SubModelo))
                                        {
                                            writer.WriteStartAttribute("SubModelo");
                                            writer.WriteString(des.SubModelo.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(des.NumeroSerie))
                                        {
                                            writer.WriteStartAttribute("NumeroSerie");
                                            writer.WriteString(des.NumeroSerie.Trim());
                                            writer.WriteEndAttribute();
                                        }


                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes this cce:ComercioExterior. The next entry, if any, writes a
                            // sibling element.
                            writer.WriteEndElement();
                        }
                    }

                    // Each INE entry writes Version and TipoProceso without checks. TipoComite is
                    // optional.
                    if (comprobante.Complemento.INEConstruccion != null)
                    {
                        foreach (CLS_INEEntity ine in comprobante.Complemento.INEConstruccion)
                        {
                            writer.WriteStartElement("ine:INE");

                            writer.WriteStartAttribute("Version");
                            writer.WriteString(ine.Version.Trim());
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("TipoProceso");
                            writer.WriteString(ine.TipoProceso.Trim());
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(ine.TipoComite))
                            {
                                writer.WriteStartAttribute("TipoComite");
                                writer.WriteString(ine.TipoComite.Trim());
                                writer.WriteEndAttribute();
                            }

                            // The top-level IdContabilidad is omitted when zero and otherwise
                            // written in plain ToString form.
                            if (ine.IdContabilidad != 0)
                            {
                                writer.WriteStartAttribute("IdContabilidad");
                                writer.WriteString(ine.IdContabilidad.ToString());
                                writer.WriteEndAttribute();
                            }

                            // ine.Entidad and each entity's Contabilidad list are enumerated
                            // without null checks. Each Contabilidad writes only its
                            // IdContabilidad.
                            foreach (CLS_Entidad entidades in ine.Entidad)
                            {
                                writer.WriteStartElement("ine:Entidad");

                                writer.WriteStartAttribute("ClaveEntidad");
                                writer.WriteString(entidades.ClaveEntidad.Trim());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(entidades.Ambito))
                                {
                                    writer.WriteStartAttribute("Ambito");
                                    writer.WriteString(entidades.Ambito.Trim());
                                    writer.WriteEndAttribute();
                                }

                                foreach (CLS_Contabilidad contabilidad in entidades.Contabilidad)
                                {
                                    writer.WriteStartElement("ine:Contabilidad");

                                    writer.WriteStartAttribute("IdContabilidad");
                                    writer.WriteString(contabilidad.IdContabilidad.ToString());
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();


                        }
                    }

                    // pago10:Pagos holds one pago10:Pago per payment, and its Version is optional.
                    if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                    {
                        writer.WriteStartElement("pago10:Pagos");

                        if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        {
                            writer.WriteStartAttribute("Version");
                            writer.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                            writer.WriteEndAttribute();
                        }

                        // Every payment field is a string the caller has already formatted, so
                        // values such as Monto and TipoCambioP are trimmed and copied without the
                        // shared decimal pattern. Each is omitted when empty.
                        foreach (Entities.Complementos.RecepcionPagos.CLS_Pago pr in comprobante.Complemento.RecepcionPagos.Pagos)
                        {

                            writer.WriteStartElement("pago10:Pago");

                            if (!string.IsNullOrEmpty(pr.FechaPago))
                            {
                                writer.WriteStartAttribute("FechaPago");
                                writer.WriteString(pr.FechaPago.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.FormaDePagoP))
                            {
                                writer.WriteStartAttribute("FormaDePagoP");
                                writer.WriteString(pr.FormaDePagoP.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.MonedaP))
                            {
                                writer.WriteStartAttribute("MonedaP");
                                writer.WriteString(pr.MonedaP.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.TipoCambioP))
                            {
                                writer.WriteStartAttribute("TipoCambioP");
                                writer.WriteString(pr.TipoCambioP.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.Monto))
                            {
                                writer.WriteStartAttribute("Monto");
                                writer.WriteString(pr.Monto.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.NumOperacion))
                            {
                                writer.WriteStartAttribute("NumOperacion");
                                writer.WriteString(pr.NumOperacion.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.RfcEmisorCtaOrd))
                            {
                                writer.WriteStartAttribute("RfcEmisorCtaOrd");
                                writer.WriteString(pr.RfcEmisorCtaOrd.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.NomBancoOrdExt))
                            {
                                writer.WriteStartAttribute("NomBancoOrdExt");
                                writer.WriteString(pr.NomBancoOrdExt.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.CtaOrdenante))
                            {
                                writer.WriteStartAttribute("CtaOrdenante");
                                writer.WriteString(pr.CtaOrdenante.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.RfcEmisorCtaBen))
                            {
                                writer.WriteStartAttribute("RfcEmisorCtaBen");
                                writer.WriteString(pr.RfcEmisorCtaBen.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.CtaBeneficiario))
                            {
                                writer.WriteStartAttribute("CtaBeneficiario");
                                writer.WriteString(pr.CtaBeneficiario.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.TipoCadPago))
                            {
                                writer.WriteStartAttribute("TipoCadPago");
                                writer.WriteString(pr.TipoCadPago.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.CertPago))
                            {
                                writer.WriteStartAttribute("CertPago");
                                writer.WriteString(pr.CertPago.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.CadPago))
                            {
                                writer.WriteStartAttribute("CadPago");
                                writer.WriteString(pr.CadPago.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(pr.SelloPago))
                            {
                                writer.WriteStartAttribute("SelloPago");
                                writer.WriteString(pr.SelloPago.Trim());
                                writer.WriteEndAttribute();
                            }

                            // pr.Documentos is enumerated without a null check. Each related
                            // document becomes a pago10:DoctoRelacionado whose attributes are all
                            // optional, preformatted strings.
                            foreach (Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado re in pr.Documentos)
                            {
                                writer.WriteStartElement("pago10:DoctoRelacionado");

                                if (!string.IsNullOrEmpty(re.IdDocumento))
                                {
                                    writer.WriteStartAttribute("IdDocumento");
                                    writer.WriteString(re.IdDocumento.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.Serie))
                                {
                                    writer.WriteStartAttribute("Serie");
                                    writer.WriteString(re.Serie.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.Folio))
                                {
                                    writer.WriteStartAttribute("Folio");
                                    writer.WriteString(re.Folio.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.MonedaDR))
                                {
                                    writer.WriteStartAttribute("MonedaDR");
                                    writer.WriteString(re.MonedaDR.Trim());
                                    writer.WriteEndAttribute();
                                }


                                if (!string.IsNullOrEmpty(re.TipoCambioDR))
                                {
                                    writer.WriteStartAttribute("TipoCambioDR");
                                    writer.WriteString(re.TipoCambioDR.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.MetodoDePagoDR))
                                {
                                    writer.WriteStartAttribute("MetodoDePagoDR");
                                    writer.WriteString(re.MetodoDePagoDR.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.NumParcialidad))
                                {
                                    writer.WriteStartAttribute("NumParcialidad");
                                    writer.WriteString(re.NumParcialidad.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.ImpSaldoAnt))
                                {
                                    writer.WriteStartAttribute("ImpSaldoAnt");
                                    writer.WriteString(re.ImpSaldoAnt.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.ImpPagado))
                                {
                                    writer.WriteStartAttribute("ImpPagado");
                                    writer.WriteString(re.ImpPagado.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(re.ImpSaldoInsoluto))
                                {
                                    writer.WriteStartAttribute("ImpSaldoInsoluto");
                                    writer.WriteString(re.ImpSaldoInsoluto.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // pr.Impuestos is also enumerated directly. Each entry writes a
                            // pago10:Impuestos with optional totals, and its Retenciones and
                            // Traslados wrappers appear only when those lists have items.
                            foreach (Entities.Complementos.RecepcionPagos.CLS_Impuestos i in pr.Impuestos)
                            {
                                writer.WriteStartElement("pago10:Impuestos");
                                if (!string.IsNullOrEmpty(i.TotalImpuestosRetenidos))
                                {
                                    writer.WriteStartAttribute("TotalImpuestosRetenidos");
                                    writer.WriteString(i.TotalImpuestosRetenidos.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(i.TotalImpuestosTrasladados))
                                {
                                    writer.WriteStartAttribute("TotalImpuestosTrasladados");
                                    writer.WriteString(i.TotalImpuestosTrasladados.Trim());
                                    writer.WriteEndAttribute();
                                }
                                if (i.Retenciones != null && i.Retenciones.Count > 0)
                                {
                                    writer.WriteStartElement("pago10:Retenciones");

                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Retencion r in i.Retenciones)
                                    {
                                        writer.WriteStartElement("pago10:Retencion");

                                        if (!string.IsNullOrEmpty(r.Impuesto))
                                        {
                                            writer.WriteStartAttribute("Impuesto");
                                            writer.WriteString(r.Impuesto.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r.Importe))
                                        {
                                            writer.WriteStartAttribute("Importe");
                                            writer.WriteString(r.Importe.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Transfer entries carry Impuesto, TipoFactor, TasaOCuota and
                                // Importe, each optional and copied as text.
                                if (i.Traslados != null && i.Traslados.Count > 0)
                                {
                                    writer.WriteStartElement("pago10:Traslados");

                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Traslado t in i.Traslados)
                                    {
                                        writer.WriteStartElement("pago10:Traslado");

                                        if (!string.IsNullOrEmpty(t.Impuesto))
                                        {
                                            writer.WriteStartAttribute("Impuesto");
                                            writer.WriteString(t.Impuesto.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(t.TipoFactor))
                                        {
                                            writer.WriteStartAttribute("TipoFactor");
                                            writer.WriteString(t.TipoFactor.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(t.TasaOCuota))
                                        {
                                            writer.WriteStartAttribute("TasaOCuota");
                                            writer.WriteString(t.TasaOCuota.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(t.Importe))
                                        {
                                            writer.WriteStartAttribute("Importe");
                                            writer.WriteString(t.Importe.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }



                                writer.WriteEndElement();
                            }

                            // Closes this pago10:Pago after its documents and taxes.
                            writer.WriteEndElement();
                        }

                        writer.WriteEndElement();
                    }

                    // Fiscal legends use the same non-empty test as their namespace and schema
                    // pair. version is required.
                    if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                    {
                        writer.WriteStartElement("leyendasFisc:LeyendasFiscales");

                        writer.WriteStartAttribute("version");
                        writer.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                        writer.WriteEndAttribute();

                        foreach (var ley in comprobante.Complemento.LeyendasFiscales.Leyendas)
                        {
                            writer.WriteStartElement("leyendasFisc:Leyenda");

                            // disposicionFiscal and norma are checked for null before trimming and
                            // are skipped when blank after Trim, so a value of only spaces is
                            // omitted.
                            if (ley.disposicionFiscal != null && !string.IsNullOrEmpty(ley.disposicionFiscal.Trim()))
                            {
                                writer.WriteStartAttribute("disposicionFiscal");
                                writer.WriteString(ley.disposicionFiscal.Trim());
                                writer.WriteEndAttribute();
                            }

                            if (ley.norma != null && !string.IsNullOrEmpty(ley.norma.Trim()))
                            {
                                writer.WriteStartAttribute("norma");
                                writer.WriteString(ley.norma.Trim());
                                writer.WriteEndAttribute();
                            }

                            // textoLeyenda is trimmed without a null check, so every legend must
                            // carry text. Blank text omits the attribute but still writes the
                            // element.
                            if (!string.IsNullOrEmpty(ley.textoLeyenda.Trim()))
                            {
                                writer.WriteStartAttribute("textoLeyenda");
                                writer.WriteString(ley.textoLeyenda.Trim());
                                writer.WriteEndAttribute();
                            }

                            writer.WriteEndElement();
                        }

                        writer.WriteEndElement();
                    }

                    // Closes cfdi:Complemento. It was opened only under the combined test above,
                    // so the close sits inside the same block.
                    writer.WriteEndElement();
                }

                // Closes the root cfdi:Comprobante. Every element opened above must be closed by
                // now for the output to be well formed.
                writer.WriteEndElement();

                // Close flushes the writer's buffered text into the memory stream and closes both.
                // MemoryStream.ToArray still returns the contents of a closed stream, so calling
                // Close before ToArray is what makes the returned bytes complete.
                writer.Close();
                return memStream.ToArray();
            }
            catch (Exception exc) { throw exc; }
        }
    }
}
