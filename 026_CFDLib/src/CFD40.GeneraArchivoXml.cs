/*
 * Serializes one CFDI 4.0 invoice entity into an indented UTF-8 XML document and returns its
 * bytes. One method drives a forward-only XmlTextWriter over a MemoryStream, so the output order
 * is exactly the call order. First come the root attributes: namespace declarations chosen from
 * the complements present, schema locations and header data. Then come InformacionGlobal, related
 * CFDIs, issuer, receiver, concepts with their taxes and sub-nodes, and document-level taxes,
 * followed by a Complemento element filled section by section. Namespace prefixes are part of
 * literal element names, so each prefix used must be declared on the root by its matching
 * conditional attribute. Most amounts go through an "N{decimals}" format with commas stripped, and
 * the carta porte section is delegated to GeneraXml_CartaPorte20, which receives the same open
 * writer.
 */
using System;
using System.Linq;
using System.Xml;
using System.Text;
using System.IO;
using System.Resources;
using System.ServiceModel;

namespace CFDLib
{
    /// <summary>
    /// Clase que sirve para generar el archivo XML que se usa como insumo para generar los cfd
    /// </summary>
    public partial class CFD40
    {
        /// <summary>
        /// Builds the whole document in one pass and hands it back as a byte array; nothing is
        /// written to disk here. CantidadDecimales becomes the fixed decimal count for most money
        /// amounts, while rates, quantities and a few totals use their own fixed formats.
        /// configuracion is not read in this method and is only passed on to
        /// GeneraXml_CartaPorte20. Emisor, Receptor, Conceptos.Concepto and many string fields are
        /// required: they are dereferenced or trimmed without a null check, so a missing one throws
        /// and the catch at the end rethrows it.
        /// </summary>
        public byte[] GeneraArchivoXml(Entities.Cfd40.Comprobante comprobante, short CantidadDecimales, Entities.ConfiguracionEntity configuracion)
        {

            XmlTextWriter textWritter;
            // Set only as the very last step of the try. Since the catch always rethrows, the
            // return after the try can only be reached once this assignment has run, which is what
            // lets the compiler accept it as definitely assigned.
            byte[] fileResult;

            try
            {
                // Turns the decimal count into a standard numeric format string, so 2 becomes "N2"
                // and 0 becomes "N0". The N format also inserts the current culture's group
                // separator, which is why nearly every amount below is followed by Replace(",",
                // ""). Under a culture that groups with commas, 1234.567 with "N2" formats as
                // "1,234.57" and is written as "1234.57". The same format rounds to the requested
                // digits, so a value with more decimals than CantidadDecimales is shortened, not
                // truncated.
                var formatDecimales = string.Format("N{0}", CantidadDecimales);
                // In-memory target for the whole document. It is never disposed on its own:
                // closing the writer at the end of the try also closes this stream, and
                // MemoryStream.ToArray still returns the contents of a closed stream, which is the
                // order the final steps rely on.
                var mstream = new MemoryStream();
                // The writer encodes with UTF-8, and WriteStartDocument on the next line writes
                // the XML prolog declaring that encoding. Characters such as ñ and ü, which appear
                // both in data and in attribute names like Año, NumAñosServicio and Antigüedad,
                // are therefore stored as UTF-8 bytes in the returned array.
                textWritter = new XmlTextWriter(mstream, Encoding.UTF8);
                textWritter.WriteStartDocument();
                // Indentation only adds whitespace between elements; attribute values are written
                // exactly as passed to WriteString, so the Trim and Replace calls below fully
                // decide what each value looks like in the output.
                textWritter.Formatting = Formatting.Indented;

                #region Comprobante
                // Opens the root element. The cfdi prefix is part of the literal name, and the
                // namespace bindings are written by hand as ordinary xmlns attributes. While this
                // start tag is open, every WriteStartAttribute lands on the root, so all root
                // attributes, both the conditional declarations and the header data, must be
                // written before the first child element is started.
                textWritter.WriteStartElement("cfdi:Comprobante");
                // Binds the cfdi prefix used by every core element to the CFDI 4.0 namespace. It
                // is written unconditionally because the root element itself carries that prefix.
                textWritter.WriteStartAttribute("xmlns:cfdi");
                textWritter.WriteString("http://www.sat.gob.mx/cfd/4");
                textWritter.WriteEndAttribute();

                // Binds the xsi prefix, which is needed only for the xsi:schemaLocation attribute
                // written after the first group of declarations.
                textWritter.WriteStartAttribute("xmlns:xsi");
                textWritter.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                textWritter.WriteEndAttribute();

                // The terceros prefix is declared only when at least one concept carries
                // PorCuentadeTerceros inside ComplementoConcepto. Find stops at the first matching
                // concept and yields null when none matches, so the declaration appears once no
                // matter how many concepts qualify. The identical test guards the terceros schema
                // pair, and the per-concept code that writes terceros elements checks the same two
                // properties, so the prefix is declared whenever those elements are written.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null
                   && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                {
                    textWritter.WriteStartAttribute("xmlns:terceros");
                    textWritter.WriteString("http://www.sat.gob.mx/terceros");
                    textWritter.WriteEndAttribute();
                }

                // Declares implocal whenever an ImpuestosLocales object exists, which is the same
                // condition under which its schema pair is appended and the
                // implocal:ImpuestosLocales element is written inside Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    textWritter.WriteStartAttribute("xmlns:implocal");
                    textWritter.WriteString("http://www.sat.gob.mx/implocal");
                    textWritter.WriteEndAttribute();
                }

                // Detallista is the one complement tied to a property on the comprobante itself
                // rather than on Complemento. Its presence decides this prefix declaration and, a
                // little further down, the matching schema pair.
                if (comprobante.ComplementoDetallista != null)
                {
                    textWritter.WriteStartAttribute("xmlns:detallista");
                    textWritter.WriteString("http://www.sat.gob.mx/detallista");
                    textWritter.WriteEndAttribute();
                }

                // Declares servicioparcial when a ServiciosParciales collection exists, even an
                // empty one. The elements that use this prefix are written one per entry inside
                // Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    textWritter.WriteStartAttribute("xmlns:servicioparcial");
                    textWritter.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    textWritter.WriteEndAttribute();
                }

                // Unlike most complements here, foreign trade needs a non-empty list before cce11
                // is declared; the schema pair below repeats exactly the same Count check, so the
                // two always appear together.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    textWritter.WriteStartAttribute("xmlns:cce11");
                    textWritter.WriteString("http://www.sat.gob.mx/ComercioExterior11");
                    textWritter.WriteEndAttribute();
                }

                // Declares ine as soon as INEConstruccion is non-null. The ine:INE elements
                // themselves are written one per entry inside Complemento, and the schema pair
                // below uses the same presence test.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    textWritter.WriteStartAttribute("xmlns:ine");
                    textWritter.WriteString("http://www.sat.gob.mx/ine");
                    textWritter.WriteEndAttribute();
                }

                // Legends need the wrapper, its list and at least one item before leyendasFisc is
                // declared. The schema pair and the LeyendasFiscales block inside Complemento use
                // the identical four-part test, so prefix, schema and elements stay in step.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    textWritter.WriteStartAttribute("xmlns:leyendasFisc");
                    textWritter.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    textWritter.WriteEndAttribute();
                }

                // Space-separated list of namespace and schema-location pairs for
                // xsi:schemaLocation. The CFDI 4.0 pair is always present; each appended pair
                // starts with its own leading space, and the Trim applied when the attribute is
                // written removes the leading space of the base string. With only local taxes
                // present the final value holds four tokens: the CFDI namespace, its xsd, the
                // implocal namespace and its xsd.
                string schemaLocation = " http://www.sat.gob.mx/cfd/4 http://www.sat.gob.mx/sitio_internet/cfd/4/cfdv40.xsd";
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                    schemaLocation += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";

                // Uses the same test as the detallista declaration above, so the prefix and its
                // schema pair are always emitted together.
                if (comprobante.ComplementoDetallista != null)
                    schemaLocation += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";

                // Payments count only when the Pagos list has at least one entry; the same test
                // decides the pago20 declaration and whether the pago20:Pagos block is written
                // inside Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/Pagos20 http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos20.xsd";
                }

                // Appended whenever CartaPorte20 is set; the cartaporte20 prefix is declared under
                // the same condition after schemaLocation has been written.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/CartaPorte20 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte20.xsd";
                }

                // Repeats the non-empty check used for the cce11 declaration, so a present but
                // empty ComercioExterior list adds neither the prefix nor this pair.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd";
                }

                // Appended when INEConstruccion is non-null, the same presence test used for the
                // ine declaration.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                }

                // The payroll schema pair needs a non-empty NominaEntity12 list, so an empty
                // collection adds no pair.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null && comprobante.Complemento.NominaEntity12.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                }

                // The notarial pair is added whenever its object exists; the notariospublicos
                // prefix is declared after schemaLocation under the same test.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }

                // Same rule for the used-vehicle complement: the presence of the object alone is
                // enough, and the vehiculousado prefix uses the same test.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }

                // Matches the servicioparcial declaration: a non-null ServiciosParciales
                // collection is enough to add this pair.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
                }

                // Same two Find calls as the terceros declaration, so the terceros schema pair
                // appears exactly when the prefix does.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null
                   && comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                {
                    schemaLocation += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                }

                // Same four-part legends test as the leyendasFisc declaration and the
                // LeyendasFiscales block.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    schemaLocation += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // Written after some xmlns attributes and before others. Attribute order carries
                // no meaning in XML, so the split only changes how the root tag reads, not what it
                // declares.
                textWritter.WriteStartAttribute("xsi:schemaLocation");
                // Trim drops the leading space that the base string starts with, so the value
                // begins directly with the CFDI namespace token.
                textWritter.WriteString(schemaLocation.Trim());
                textWritter.WriteEndAttribute();

                // The remaining prefixes are declared after schemaLocation; they are still root
                // attributes because no child element has been started yet. nomina12 is declared
                // as soon as the NominaEntity12 collection exists.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    textWritter.WriteStartAttribute("xmlns:nomina12");
                    textWritter.WriteString("http://www.sat.gob.mx/nomina12");
                    textWritter.WriteEndAttribute();
                }

                // notariospublicos is declared on the same presence test used for its schema pair
                // and for writing the NotariosPublicos element.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    textWritter.WriteStartAttribute("xmlns:notariospublicos");
                    textWritter.WriteString("http://www.sat.gob.mx/notariospublicos");
                    textWritter.WriteEndAttribute();
                }

                // vehiculousado follows the same presence test as its schema pair and the
                // VehiculoUsado element inside Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    textWritter.WriteStartAttribute("xmlns:vehiculousado");
                    textWritter.WriteString("http://www.sat.gob.mx/vehiculousado");
                    textWritter.WriteEndAttribute();
                }

                // Declared only for a non-empty Pagos list, the same test used for the Pagos20
                // schema pair and the pago20:Pagos block.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    textWritter.WriteStartAttribute("xmlns:pago20");
                    textWritter.WriteString("http://www.sat.gob.mx/Pagos20");
                    textWritter.WriteEndAttribute();
                }

                // cartaporte20 is declared whenever CartaPorte20 is set. No element written in
                // this method uses that prefix; the open writer is handed to
                // GeneraXml_CartaPorte20 at the end of Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    textWritter.WriteStartAttribute("xmlns:cartaporte20");
                    textWritter.WriteString("http://www.sat.gob.mx/CartaPorte20");
                    textWritter.WriteEndAttribute();
                }

                // First header attribute. Version is required: Trim on a null value throws, and
                // the exception surfaces to the caller through the catch.
                textWritter.WriteStartAttribute("Version");
                textWritter.WriteString(comprobante.Version.Trim());
                textWritter.WriteEndAttribute();

                // Serie and Folio are optional: a null or empty value leaves the attribute out. A
                // value of only spaces passes the test and is then written as an empty string
                // after Trim.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    textWritter.WriteStartAttribute("Serie");
                    textWritter.WriteString(comprobante.Serie.Trim());
                    textWritter.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Folio))
                {
                    textWritter.WriteStartAttribute("Folio");
                    textWritter.WriteString(comprobante.Folio.ToString().Trim());
                    textWritter.WriteEndAttribute();
                }

                textWritter.WriteStartAttribute("Fecha");
                // The "s" standard format gives the sortable pattern of year-month-day, a literal
                // T, then hour:minute:second, with no fraction and no time zone, so Fecha is
                // written as stored, with no conversion to another time zone.
                textWritter.WriteString(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-').Trim());
                textWritter.WriteEndAttribute();

                // Sello is copied from the entity as it is; this method does not compute any seal.
                // It must be non-null because it is trimmed.
                textWritter.WriteStartAttribute("Sello");
                textWritter.WriteString(comprobante.Sello.Trim());
                textWritter.WriteEndAttribute();

                //Condición para incluir FormaPago comprobante de nómina
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    // Reached only through two nested tests: MetodoPago must be non-empty, and
                    // TipoDeComprobante must be neither "T" nor "P", compared ignoring case. So a
                    // document of type "i" with any non-empty MetodoPago gets FormaPago, while
                    // type "p" leaves it out. FormaPago itself is then required, since it is
                    // trimmed without a check.
                    textWritter.WriteStartAttribute("FormaPago");
                    textWritter.WriteString(comprobante.FormaPago.Trim());
                    textWritter.WriteEndAttribute();
                }

                // Certificate number and certificate text are required and copied after trimming;
                // nothing here reads or validates a certificate.
                textWritter.WriteStartAttribute("NoCertificado");
                textWritter.WriteString(comprobante.NoCertificado.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("Certificado");
                textWritter.WriteString(comprobante.Certificado.Trim());
                textWritter.WriteEndAttribute();

                //Validación para incluir CondicionesDePago para comprobante de nómina
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago))
                {
                    // CondicionesDePago needs non-whitespace text, a stricter test than the
                    // IsNullOrEmpty checks elsewhere, and a type other than T, P or N, ignoring
                    // case. A payroll document of type "N" therefore never carries this attribute,
                    // even when the field is filled.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                    {
                        textWritter.WriteStartAttribute("CondicionesDePago");
                        textWritter.WriteString(comprobante.CondicionesDePago.Trim());
                        textWritter.WriteEndAttribute();
                    }
                }

                textWritter.WriteStartAttribute("SubTotal");
                // When a RecepcionPagos object is present, SubTotal is written with the value's
                // default ToString, which has no fixed decimal count; otherwise it uses the shared
                // N format with commas removed. With two decimals a SubTotal of 0 comes out as
                // "0.00" on the second path. Only the presence of the RecepcionPagos object is
                // tested, not whether it holds any payments.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    textWritter.WriteString(comprobante.SubTotal.ToString().Replace(",", "").Trim());
                }
                else
                {
                    textWritter.WriteString(comprobante.SubTotal.ToString(formatDecimales).Replace(",", "").Trim());
                }
                textWritter.WriteEndAttribute();

                // The document-level discount is written only when positive; zero and negative
                // values leave the attribute out.
                if (comprobante.Descuento > 0)
                {
                    textWritter.WriteStartAttribute("Descuento");
                    textWritter.WriteString(comprobante.Descuento.ToString(formatDecimales).Replace(",", "").Trim());
                    textWritter.WriteEndAttribute();
                }

                // Moneda is required and trimmed. It also feeds the TipoCambio test below, which
                // compares the untrimmed value with "XXX".
                textWritter.WriteStartAttribute("Moneda");
                textWritter.WriteString(comprobante.Moneda.Trim());
                textWritter.WriteEndAttribute();

                // TipoCambio is written only when positive and Moneda is not exactly "XXX"; that
                // comparison is case-sensitive, unlike the type comparisons. A rate of exactly 1
                // uses "N0" and becomes "1"; any other rate gets six decimals, so 17.5 becomes
                // "17.500000" and 17.1234567 rounds to "17.123457".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    textWritter.WriteStartAttribute("TipoCambio");
                    textWritter.WriteString(comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0").Replace(",", "").Trim() : comprobante.TipoCambio.ToString("N6").Replace(",", "").Trim());
                    textWritter.WriteEndAttribute();
                }

                // Total follows the same two-way rule as SubTotal: default ToString when
                // RecepcionPagos is present, the shared N format with commas removed otherwise.
                textWritter.WriteStartAttribute("Total");
                if(comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    textWritter.WriteString(comprobante.Total.ToString().Replace(",", "").Trim());
                }
                else
                {
                    textWritter.WriteString(comprobante.Total.ToString(formatDecimales).Replace(",", "").Trim());
                }
                textWritter.WriteEndAttribute();

                // Written as given after Trim, while every comparison against "T", "P" and "N" in
                // this method ignores case, so a lowercase type passes those checks and is still
                // written in lowercase.
                textWritter.WriteStartAttribute("TipoDeComprobante");
                textWritter.WriteString(comprobante.TipoDeComprobante.Trim());
                textWritter.WriteEndAttribute();

                // ExportacionSAT is required; its trimmed value is written under the attribute
                // name Exportacion.
                textWritter.WriteStartAttribute("Exportacion");
                textWritter.WriteString(comprobante.ExportacionSAT.Trim());
                textWritter.WriteEndAttribute();

                //Validación para incluir MetodoPago para comprobante de nómina
                if (!string.IsNullOrEmpty(comprobante.MetodoPago))
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    // Same nested pair of tests as FormaPago: MetodoPago must be non-empty and the
                    // type must not be T or P. The two attributes therefore appear together or not
                    // at all, although they sit at different places in the attribute list.
                    textWritter.WriteStartAttribute("MetodoPago");
                    textWritter.WriteString(comprobante.MetodoPago.Trim());
                    textWritter.WriteEndAttribute();
                }

                // LugarExpedicion is required and trimmed. Confirmacion, written next, is optional
                // and omitted when null or empty.
                textWritter.WriteStartAttribute("LugarExpedicion");
                textWritter.WriteString(comprobante.LugarExpedicion.Trim());
                textWritter.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Confirmacion))
                {
                    textWritter.WriteStartAttribute("Confirmacion");
                    textWritter.WriteString(comprobante.Confirmacion.Trim());
                    textWritter.WriteEndAttribute();
                }

                // InformacionGlobal is written only when PeriodicidadSAT, MesesSAT and AnioSAT are
                // all non-empty; if any one is missing the whole node is skipped rather than
                // written partially. Starting this element closes the root start tag, so no
                // further root attributes can follow.
                if(!string.IsNullOrEmpty(comprobante.PeriodicidadSAT) && !string.IsNullOrEmpty(comprobante.MesesSAT) && !string.IsNullOrEmpty(comprobante.AnioSAT))
                {
                    textWritter.WriteStartElement("cfdi:InformacionGlobal");
                    textWritter.WriteStartAttribute("Periodicidad");
                    textWritter.WriteString(comprobante.PeriodicidadSAT.Trim());
                    textWritter.WriteEndAttribute();
                    textWritter.WriteStartAttribute("Meses");
                    textWritter.WriteString(comprobante.MesesSAT.Trim());
                    textWritter.WriteEndAttribute();
                    // The attribute name contains ñ; it is a valid XML name character and is
                    // encoded as UTF-8 with the rest of the document.
                    textWritter.WriteStartAttribute("Año");
                    textWritter.WriteString(comprobante.AnioSAT.Trim());
                    textWritter.WriteEndAttribute();

                    // Closes InformacionGlobal, which has only attributes and no children.
                    textWritter.WriteEndElement();
                }

                // Related CFDIs need a non-empty list. TipoRelacion is written once for the whole
                // group and is required, since it is trimmed without a check.
                if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    textWritter.WriteStartElement("cfdi:CfdiRelacionados");
                    textWritter.WriteStartAttribute("TipoRelacion");
                    textWritter.WriteString(comprobante.CfdiRelacionados.TipoRelacion.Trim());
                    textWritter.WriteEndAttribute();

                    foreach (var r in comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        // Entries with a null or empty UUID are skipped rather than written empty.
                        // If every entry is blank, CfdiRelacionados is still written with its
                        // TipoRelacion and no children.
                        if (!string.IsNullOrEmpty(r.UUID))
                        {
                            textWritter.WriteStartElement("cfdi:CfdiRelacionado");
                            textWritter.WriteStartAttribute("UUID");
                            textWritter.WriteString(r.UUID.Trim());
                            textWritter.WriteEndAttribute();
                            textWritter.WriteEndElement();
                        }
                    }
                    textWritter.WriteEndElement();
                }

                #endregion

                #region emisor
                // Issuer node. Rfc, Nombre and RegimenFiscal are required and trimmed; a null
                // Emisor or a null field throws, and the exception reaches the caller through the
                // catch.
                textWritter.WriteStartElement("cfdi:Emisor");
                textWritter.WriteStartAttribute("Rfc");
                textWritter.WriteString(comprobante.Emisor.Rfc.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("Nombre");
                textWritter.WriteString(comprobante.Emisor.Nombre.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("RegimenFiscal");
                textWritter.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                textWritter.WriteEndAttribute();

                // FacAtrAdquirente is the only optional issuer attribute, left out when null or
                // empty.
                if (!string.IsNullOrEmpty(comprobante.Emisor.FacAtrAdquirente))
                {
                    textWritter.WriteStartAttribute("FacAtrAdquirente");
                    textWritter.WriteString(comprobante.Emisor.FacAtrAdquirente.Trim());
                    textWritter.WriteEndAttribute();
                }
                
                textWritter.WriteEndElement();
                #endregion

                #region receptor
                // Receiver node. Rfc, Nombre, DomicilioFiscalReceptor, RegimenFiscalReceptor and
                // UsoCFDI are required; attributes go out in this fixed order, with the two
                // optional foreign-residence fields in between.
                textWritter.WriteStartElement("cfdi:Receptor");
                textWritter.WriteStartAttribute("Rfc");
                textWritter.WriteString(comprobante.Receptor.Rfc.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("Nombre");
                textWritter.WriteString(comprobante.Receptor.Nombre.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("DomicilioFiscalReceptor");
                textWritter.WriteString(comprobante.Receptor.DomicilioFiscalReceptor.Trim());
                textWritter.WriteEndAttribute();

                // ResidenciaFiscal and NumRegIdTrib are independent: each is written on its own
                // when non-empty, and nothing here checks that they come as a pair.
                if (!string.IsNullOrEmpty(comprobante.Receptor.ResidenciaFiscal))
                {
                    textWritter.WriteStartAttribute("ResidenciaFiscal");
                    textWritter.WriteString(comprobante.Receptor.ResidenciaFiscal.Trim());
                    textWritter.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Receptor.NumRegIdTrib))
                {
                    textWritter.WriteStartAttribute("NumRegIdTrib");
                    textWritter.WriteString(comprobante.Receptor.NumRegIdTrib.Trim());
                    textWritter.WriteEndAttribute();
                }

                textWritter.WriteStartAttribute("RegimenFiscalReceptor");
                textWritter.WriteString(comprobante.Receptor.RegimenFiscalReceptor.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteStartAttribute("UsoCFDI");
                textWritter.WriteString(comprobante.Receptor.UsoCFDI.Trim());
                textWritter.WriteEndAttribute();

                textWritter.WriteEndElement();
                #endregion

                #region conceptos
                // Conceptos is always written. Conceptos and its Concepto list must both be
                // non-null because the list is iterated directly; an empty list yields an empty
                // Conceptos element.
                textWritter.WriteStartElement("cfdi:Conceptos");
                foreach (var c in comprobante.Conceptos.Concepto)
                {
                    // Each concept writes all of its attributes first and only then its children,
                    // in this order: Impuestos, ACuentaTerceros, InformacionAduanera,
                    // CuentaPredial, ComplementoConcepto, Parte. Attributes must come first
                    // because starting a child element closes the concept's start tag.
                    textWritter.WriteStartElement("cfdi:Concepto");
                    textWritter.WriteStartAttribute("ClaveProdServ");
                    // ClaveProdServ is required and trimmed; NoIdentificacion after it is optional
                    // and omitted when null or empty.
                    textWritter.WriteString(c.ClaveProdServ.Trim());
                    textWritter.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(c.NoIdentificacion))
                    {
                        textWritter.WriteStartAttribute("NoIdentificacion");
                        textWritter.WriteString(c.NoIdentificacion.Trim());
                        textWritter.WriteEndAttribute();
                    }

                    // The quantity format depends on the document's complements. With a
                    // RecepcionPagos or NominaEntity12 object present it uses the default
                    // ToString, unchanged; otherwise it gets six fixed decimals with commas
                    // removed, so 2.5 becomes "2.500000" and 1500 becomes "1,500.000000" and then
                    // "1500.000000".
                    textWritter.WriteStartAttribute("Cantidad");
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        textWritter.WriteString(c.Cantidad.ToString());
                    else
                        textWritter.WriteString(c.Cantidad.ToString("N6").Replace(",", ""));
                    textWritter.WriteEndAttribute();

                    // ClaveUnidad is required and trimmed; the descriptive Unidad is optional and
                    // skipped when null or empty.
                    textWritter.WriteStartAttribute("ClaveUnidad");
                    textWritter.WriteString(c.ClaveUnidad.Trim());
                    textWritter.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(c.Unidad))
                    {
                        textWritter.WriteStartAttribute("Unidad");
                        textWritter.WriteString(c.Unidad.Trim());
                        textWritter.WriteEndAttribute();
                    }

                    // Descripcion is required and trimmed. The writer escapes characters such as
                    // &, < and quotes inside attribute values, so descriptions need no manual
                    // escaping.
                    textWritter.WriteStartAttribute("Descripcion");
                    textWritter.WriteString(c.Descripcion.Trim());
                    textWritter.WriteEndAttribute();

                    // ValorUnitario follows the quantity's rule: default ToString for payments or
                    // payroll, six fixed decimals otherwise; here the comma removal runs on both
                    // paths.
                    textWritter.WriteStartAttribute("ValorUnitario");
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                        textWritter.WriteString(c.ValorUnitario.ToString().Replace(",", ""));
                    else
                        textWritter.WriteString(c.ValorUnitario.ToString("N6").Replace(",", ""));
                    textWritter.WriteEndAttribute();

                    // Importe switches on payments alone, not on payroll. A payroll document
                    // therefore gets ValorUnitario in default form but Importe in the shared N
                    // format: with two decimals an amount of 1000 is written as "1000.00".
                    textWritter.WriteStartAttribute("Importe");
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        textWritter.WriteString(c.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        textWritter.WriteString(c.Importe.ToString(formatDecimales).Replace(",", ""));
                    }
                    textWritter.WriteEndAttribute();

                    // The per-concept discount is written only when positive, in the shared
                    // decimal format with commas removed.
                    if(c.Descuento > 0)
                    {
                        textWritter.WriteStartAttribute("Descuento");
                        textWritter.WriteString(c.Descuento.ToString(formatDecimales).Replace(",", ""));
                        textWritter.WriteEndAttribute();
                    }
                    
                    // ObjetoImp is required and taken from the property ObjetoImpuesto.
                    textWritter.WriteStartAttribute("ObjetoImp");
                    textWritter.WriteString(c.ObjetoImpuesto.Trim());
                    textWritter.WriteEndAttribute();

                    // Concept taxes are skipped entirely for type "T", ignoring case. Otherwise
                    // the Impuestos node appears only if there is at least one traslado or one
                    // retención; a Traslados or Retenciones object, when present, must hold a
                    // non-null list because Count is read without a check.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0)
                    {
                        if (c.Impuestos != null && ((c.Impuestos.Traslados != null && c.Impuestos.Traslados.Traslado.Count > 0)
                            || (c.Impuestos.Retenciones != null && c.Impuestos.Retenciones.Retencion.Count > 0)))
                        {
                            textWritter.WriteStartElement("cfdi:Impuestos");
                            // Inside a concept Traslados are written before Retenciones; at
                            // document level the order is the other way round.
                            if (c.Impuestos.Traslados != null && c.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                textWritter.WriteStartElement("cfdi:Traslados");
                                foreach (var t in c.Impuestos.Traslados.Traslado)
                                {
                                    textWritter.WriteStartElement("cfdi:Traslado");

                                    // Base is omitted when zero or negative, so a transfer without
                                    // a base carries only Impuesto, TipoFactor and whatever rate
                                    // and amount the tests below allow.
                                    if (t.Base > 0)
                                    {
                                        textWritter.WriteStartAttribute("Base");
                                        textWritter.WriteString(t.Base.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteStartAttribute("Impuesto");
                                    textWritter.WriteString(t.Impuesto.Trim());
                                    textWritter.WriteEndAttribute();

                                    // Impuesto and TipoFactor are required strings; TipoFactor is
                                    // also the input to both tests that follow.
                                    textWritter.WriteStartAttribute("TipoFactor");
                                    textWritter.WriteString(t.TipoFactor.Trim());
                                    textWritter.WriteEndAttribute();

                                    // TasaOCuota is written when it is positive or when TipoFactor
                                    // is not exactly "Exento" (a case-sensitive check). A "Tasa"
                                    // of 0.16 is written as "0.160000", a "Tasa" of 0 as
                                    // "0.000000", and an "Exento" with rate 0 leaves the attribute
                                    // out. N6 output is not stripped of commas; rates under 1000
                                    // never contain a group separator.
                                    if (t.TasaOCuota > 0 || t.TipoFactor != "Exento")
                                    {
                                        textWritter.WriteStartAttribute("TasaOCuota");
                                        textWritter.WriteString(t.TasaOCuota.ToString("N6").Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    // Importe needs either a positive amount or TipoFactor exactly
                                    // "Tasa", and never appears for "Exento" in any casing. So a
                                    // zero-rate "Tasa" still writes Importe as "0.00" with two
                                    // decimals, while a "Cuota" with a zero amount leaves it out.
                                    if ((t.Importe > 0 || t.TipoFactor == "Tasa") && string.Compare(t.TipoFactor, "Exento", true) != 0)
                                    {
                                        textWritter.WriteStartAttribute("Importe");
                                        textWritter.WriteString(t.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteEndElement();
                                }
                                textWritter.WriteEndElement();
                            }

                            // Retenciones come after Traslados. Every retención writes all five
                            // attributes, including a zero Base or Importe, with no conditions.
                            if (c.Impuestos.Retenciones != null && c.Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                textWritter.WriteStartElement("cfdi:Retenciones");
                                foreach (var r in c.Impuestos.Retenciones.Retencion)
                                {
                                    textWritter.WriteStartElement("cfdi:Retencion");

                                    textWritter.WriteStartAttribute("Base");
                                    textWritter.WriteString(r.Base.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("Impuesto");
                                    textWritter.WriteString(r.Impuesto.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("TipoFactor");
                                    textWritter.WriteString(r.TipoFactor.Trim());
                                    textWritter.WriteEndAttribute();

                                    // Rates use six fixed decimals regardless of
                                    // CantidadDecimales, while Base and Importe use the shared
                                    // format.
                                    textWritter.WriteStartAttribute("TasaOCuota");
                                    textWritter.WriteString(r.TasaOCuota.ToString("N6").Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("Importe");
                                    textWritter.WriteString(r.Importe.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteEndElement();
                                }
                                textWritter.WriteEndElement();
                            }
                            // Closes the concept's Impuestos; the outer check guarantees it holds
                            // at least one child group.
                            textWritter.WriteEndElement();
                        }
                    }

                    // ACuentaTerceros is fed from the same PorCuentadeTerceros object as the
                    // terceros complement written later in this concept, so that data appears
                    // twice in two shapes. Values here are written untrimmed, and
                    // InformacionFiscalTercero must be set because its CodigoPostal is read
                    // without a check.
                    if(c.ComplementoConcepto != null && c.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        textWritter.WriteStartElement("cfdi:ACuentaTerceros");
                        textWritter.WriteStartAttribute("RfcACuentaTerceros");
                        textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.RFC);
                        textWritter.WriteEndAttribute();
                        textWritter.WriteStartAttribute("NombreACuentaTerceros");
                        textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.Nombre);
                        textWritter.WriteEndAttribute();
                        textWritter.WriteStartAttribute("RegimenFiscalACuentaTerceros");
                        textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.RegimenFiscal);
                        textWritter.WriteEndAttribute();
                        textWritter.WriteStartAttribute("DomicilioFiscalACuentaTerceros");
                        textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
                        textWritter.WriteEndAttribute();
                        textWritter.WriteEndElement();
                    }

                    // One InformacionAduanera element per customs entry, each carrying only
                    // NumeroPedimento, written as stored without Trim.
                    if(c.InformacionAduanera != null && c.InformacionAduanera.Count > 0)
                    {
                        foreach(var i in c.InformacionAduanera)
                        {
                            textWritter.WriteStartElement("cfdi:InformacionAduanera");
                            textWritter.WriteStartAttribute("NumeroPedimento");
                            textWritter.WriteString(i.NumeroPedimento);
                            textWritter.WriteEndAttribute();
                            textWritter.WriteEndElement();
                        }
                    }

                    // CuentaPredial, when present, requires a non-null Numero, which is trimmed
                    // before writing.
                    if (c.CuentaPredial != null)
                    {
                        textWritter.WriteStartElement("cfdi:CuentaPredial");
                        textWritter.WriteStartAttribute("Numero");
                        textWritter.WriteString(c.CuentaPredial.Numero.Trim());
                        textWritter.WriteEndAttribute();
                        textWritter.WriteEndElement();
                    }

                    // The ComplementoConcepto wrapper is written only for third-party data, so a
                    // ComplementoConcepto without PorCuentadeTerceros produces nothing. Its
                    // children use the terceros prefix declared on the root under the same
                    // condition.
                    if(c.ComplementoConcepto != null && c.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        textWritter.WriteStartElement("cfdi:ComplementoConcepto");
                        if(c.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            textWritter.WriteStartElement("terceros:PorCuentadeTerceros");
                            // Version, RFC and Nombre are trimmed before the emptiness test, so
                            // they must be non-null; each is omitted when empty after trimming.
                            // Attribute names in this complement are lowercase, unlike the core
                            // CFDI attributes.
                            if(!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.Version.Trim()))
                            {
                                textWritter.WriteStartAttribute("version");
                                textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()))
                            {
                                textWritter.WriteStartAttribute("rfc");
                                textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            if(!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()))
                            {
                                textWritter.WriteStartAttribute("nombre");
                                textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            // Fiscal address of the third party: each part is trimmed and written
                            // only when non-empty. Because Trim runs before the test, every part
                            // must be non-null even when it is meant to be left out.
                            if(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                            {
                                textWritter.WriteStartElement("terceros:InformacionFiscalTercero ");
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()))
                                {
                                    textWritter.WriteStartAttribute("calle");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()))
                                {
                                    textWritter.WriteStartAttribute("noExterior");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()))
                                {
                                    textWritter.WriteStartAttribute("noInterior");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()))
                                {
                                    textWritter.WriteStartAttribute("colonia");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()))
                                {
                                    textWritter.WriteStartAttribute("localidad");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()))
                                {
                                    textWritter.WriteStartAttribute("referencia");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()))
                                {
                                    textWritter.WriteStartAttribute("municipio");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()))
                                {
                                    textWritter.WriteStartAttribute("estado");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()))
                                {
                                    textWritter.WriteStartAttribute("pais");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()))
                                {
                                    textWritter.WriteStartAttribute("codigoPostal");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();
                            }

                            // Third-party customs data. numero and aduana are optional, and fecha
                            // is left out when it holds DateTime.MinValue, the value of an unset
                            // DateTime; otherwise it is written as yyyy-MM-dd with no time part.
                            if(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                            {
                                textWritter.WriteStartElement("terceros:InformacionAduanera");
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                {
                                    textWritter.WriteStartAttribute("numero");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                {
                                    textWritter.WriteStartAttribute("fecha");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                {
                                    textWritter.WriteStartAttribute("aduana");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();

                            }

                            // One terceros:Parte per part. cantidad is always written with six
                            // fixed decimals; valorUnitario and importe appear only when positive
                            // and use the shared format; descripcion is written untrimmed.
                            if(c.ComplementoConcepto.PorCuentadeTerceros.Parte != null && c.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                            {
                                foreach(var p in c.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                {
                                    textWritter.WriteStartElement("terceros:Parte");
                                    textWritter.WriteStartAttribute("cantidad");
                                    textWritter.WriteString(p.Cantidad.ToString("N6").Replace(",", ""));
                                    textWritter.WriteEndAttribute();
                                    if(!string.IsNullOrEmpty(p.Unidad))
                                    {
                                        textWritter.WriteStartAttribute("unidad");
                                        textWritter.WriteString(p.Unidad.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(p.NoIdentificacion))
                                    {
                                        textWritter.WriteStartAttribute("noIdentificacion");
                                        textWritter.WriteString(p.NoIdentificacion.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(p.Descripcion))
                                    {
                                        textWritter.WriteStartAttribute("descripcion");
                                        textWritter.WriteString(p.Descripcion);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (p.ValorUnitario > 0)
                                    {
                                        textWritter.WriteStartAttribute("valorUnitario");
                                        textWritter.WriteString(p.ValorUnitario.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (p.Importe > 0)
                                    {
                                        textWritter.WriteStartAttribute("importe");
                                        textWritter.WriteString(p.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }
                                    // A part may carry several customs entries, written as its
                                    // children after all of its attributes, with the same MinValue
                                    // rule for fecha.
                                    if(p.InformacionAduanera != null && p.InformacionAduanera.Count >0)
                                    {
                                        foreach(var i in p.InformacionAduanera)
                                        {
                                            textWritter.WriteStartElement("terceros:InformacionAduanera");
                                            if (!string.IsNullOrEmpty(i.Numero))
                                            {
                                                textWritter.WriteStartAttribute("numero");
                                                textWritter.WriteString(i.Numero.Trim());
                                                textWritter.WriteEndAttribute();
                                            }
                                            if (i.Fecha != DateTime.MinValue)
                                            {
                                                textWritter.WriteStartAttribute("fecha");
                                                textWritter.WriteString(i.Fecha.ToString("yyyy-MM-dd"));
                                                textWritter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(i.Aduana))
                                            {
                                                textWritter.WriteStartAttribute("aduana");
                                                textWritter.WriteString(i.Aduana.Trim());
                                                textWritter.WriteEndAttribute();
                                            }
                                            textWritter.WriteEndElement();
                                        }
                                    }
                                    textWritter.WriteEndElement();
                                }
                            }

                            // CuentaPredial needs a non-null Numero with content after trimming;
                            // because the inner test repeats it, the element and its numero
                            // attribute always appear together.
                            if(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                            {
                                textWritter.WriteStartElement("terceros:CuentaPredial");
                                if(!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                {
                                    textWritter.WriteStartAttribute("numero");
                                    textWritter.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();
                            }

                            // terceros:Impuestos is written whenever the object exists, even with
                            // both lists empty, in which case it has no children. Retenciones come
                            // before Traslados.
                            if(c.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                            {
                                textWritter.WriteStartElement("terceros:Impuestos");

                                if(c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                {
                                    textWritter.WriteStartElement("terceros:Retenciones");
                                    foreach(var r in c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                    {
                                        textWritter.WriteStartElement("terceros:Retencion");
                                        textWritter.WriteStartAttribute("impuesto");
                                        // The retained tax is written as an enum member name:
                                        // Enum.GetName maps the stored Impuesto onto
                                        // enumImpuestoRetencion. A value with no matching member
                                        // makes GetName return null, and the Trim call then
                                        // throws.
                                        textWritter.WriteString(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), r.Impuesto).Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("importe");
                                        textWritter.WriteString(r.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }

                                if (c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                {
                                    textWritter.WriteStartElement("terceros:Traslados");
                                    foreach (var t in c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                    {
                                        textWritter.WriteStartElement("terceros:Traslado");

                                        textWritter.WriteStartAttribute("impuesto");
                                        textWritter.WriteString(t.Impuesto.Trim());
                                        textWritter.WriteEndAttribute();
                                        
                                        // tasa uses the shared decimal format instead of six fixed
                                        // decimals, so a rate of 0.16 is written as "0.16" with
                                        // two decimals and as "0" with none.
                                        textWritter.WriteStartAttribute("tasa");
                                        textWritter.WriteString(t.Tasa.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("importe");
                                        textWritter.WriteString(t.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }

                                textWritter.WriteEndElement();
                            }

                            // Closes terceros:PorCuentadeTerceros; the next end closes
                            // cfdi:ComplementoConcepto.
                            textWritter.WriteEndElement();
                        }
                        textWritter.WriteEndElement();
                    }

                    // Concept parts come last within the concept. ClaveProdServ is required and
                    // trimmed, Cantidad always has six fixed decimals, ValorUnitario and Importe
                    // appear only when positive, and Descripcion is written untrimmed.
                    if(c.Parte != null && c.Parte.Count > 0)
                    {
                        foreach(var p in c.Parte)
                        {
                            textWritter.WriteStartElement("cfdi:Parte");

                            textWritter.WriteStartAttribute("ClaveProdServ");
                            textWritter.WriteString(p.ClaveProdServ.Trim());
                            textWritter.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(p.NoIdentificacion))
                            {
                                textWritter.WriteStartAttribute("NoIdentificacion");
                                textWritter.WriteString(p.NoIdentificacion.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            textWritter.WriteStartAttribute("Cantidad");
                            textWritter.WriteString(p.Cantidad.ToString("N6").Replace(",", ""));
                            textWritter.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(p.Unidad))
                            {
                                textWritter.WriteStartAttribute("Unidad");
                                textWritter.WriteString(p.Unidad.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            textWritter.WriteStartAttribute("Descripcion");
                            textWritter.WriteString(p.Descripcion);
                            textWritter.WriteEndAttribute();

                            if (p.ValorUnitario > 0)
                            {
                                textWritter.WriteStartAttribute("ValorUnitario");
                                textWritter.WriteString(p.ValorUnitario.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                            }

                            if (p.Importe > 0)
                            {
                                textWritter.WriteStartAttribute("Importe");
                                textWritter.WriteString(p.Importe.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                            }

                            // The customs entries of a part are nested inside that part's element,
                            // one element per NumeroPedimento.
                            if (p.InformacionAduanera != null && p.InformacionAduanera.Count > 0)
                            {
                                foreach (var i in p.InformacionAduanera)
                                {
                                    textWritter.WriteStartElement("cfdi:InformacionAduanera");
                                    textWritter.WriteStartAttribute("NumeroPedimento");
                                    textWritter.WriteString(i.NumeroPedimento);
                                    textWritter.WriteEndAttribute();
                                    textWritter.WriteEndElement();
                                }
                            }

                            textWritter.WriteEndElement();

                        }
                    }

                    // Closes the concept; the end after the loop closes Conceptos.
                    textWritter.WriteEndElement();
                }

                textWritter.WriteEndElement();
                #endregion

                #region impuesto
                // Document-level taxes are skipped for types T, P and N, ignoring case, a wider
                // exclusion than at concept level, where only T is skipped. For the other types
                // the node is written only when some retención or traslado exists.
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    if (comprobante.Impuestos != null && ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        ||(comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)))
                    {
                        textWritter.WriteStartElement("cfdi:Impuestos");
                        // TotalImpuestosRetenidos appears only when positive, even if retentions
                        // are listed.
                        if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                        {
                            textWritter.WriteStartAttribute("TotalImpuestosRetenidos");
                            textWritter.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(formatDecimales).Replace(",", ""));
                            textWritter.WriteEndAttribute();
                        }

                        // TotalImpuestosTrasladados is written whenever there are transfers, even
                        // when its value is zero, so a document with only exempt transfers still
                        // carries "0.00" with two decimals. The value comes from the property
                        // TotalImpuestosTraslados.
                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            textWritter.WriteStartAttribute("TotalImpuestosTrasladados");
                            textWritter.WriteString(comprobante.Impuestos.TotalImpuestosTraslados.ToString(formatDecimales).Replace(",", ""));
                            textWritter.WriteEndAttribute();
                        }

                        // Retenciones are written before Traslados at this level. Each summarised
                        // retención carries only Impuesto and Importe, with no Base or rate.
                        if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            textWritter.WriteStartElement("cfdi:Retenciones");
                            foreach (var r in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                textWritter.WriteStartElement("cfdi:Retencion");
                                textWritter.WriteStartAttribute("Impuesto");
                                textWritter.WriteString(r.Impuesto.Trim());
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("Importe");
                                textWritter.WriteString(r.Importe.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteEndElement();
                            }
                            textWritter.WriteEndElement();
                        }

                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {

                            textWritter.WriteStartElement("cfdi:Traslados");
                            foreach (var t in comprobante.Impuestos.Traslados.Traslado)
                            {
                                textWritter.WriteStartElement("cfdi:Traslado");
                                // At this level Base is always written, even when zero, unlike
                                // concept-level transfers, where a non-positive Base is omitted.
                                textWritter.WriteStartAttribute("Base");
                                textWritter.WriteString(t.Base.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("Impuesto");
                                textWritter.WriteString(t.Impuesto.Trim());
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("TipoFactor");
                                textWritter.WriteString(t.TipoFactor.Trim());
                                textWritter.WriteEndAttribute();
                                // The rate test here uses a non-zero check where concept level
                                // uses a positive check. With TipoFactor exactly "Exento" and a
                                // zero rate the attribute is left out; any other factor always
                                // gets six decimals.
                                if (t.TasaOCuota != 0 || t.TipoFactor != "Exento")
                                {
                                    textWritter.WriteStartAttribute("TasaOCuota");
                                    textWritter.WriteString(t.TasaOCuota.ToString("N6").Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                // Importe is written for every non-exempt transfer, even when
                                // zero; the comparison with "Exento" here ignores case.
                                if (string.Compare(t.TipoFactor, "Exento", true) != 0)
                                {
                                    textWritter.WriteStartAttribute("Importe");
                                    textWritter.WriteString(t.Importe.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();
                            }
                            textWritter.WriteEndElement();
                        }
                        textWritter.WriteEndElement();
                    }
                }

                #endregion

                #region complementos
                // Complemento is opened only when at least one known complement has content. A
                // Complemento object with nothing qualifying produces no element, and in that case
                // GeneraXml_CartaPorte20 is not called either. ComplementoDetallista plays no part
                // in this test.
                if (comprobante.Complemento != null)
                {
                    if(comprobante.Complemento.NominaEntity12 != null || comprobante.Complemento.ImpuestosLocales != null 
                        || (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        || comprobante.Complemento.CartaPorte20 != null
                        || (comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0) 
                        || (comprobante.Complemento.INEConstruccion != null && comprobante.Complemento.INEConstruccion.Count > 0)
                        || comprobante.Complemento.NotariosPublicos != null
                        || (comprobante.Complemento.ServiciosParciales != null && comprobante.Complemento.ServiciosParciales.Count > 0)
                        || comprobante.Complemento.VehiculoUsado != null
                        || (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                    )
                    {
                        // The sections below write into this element in a fixed order: local
                        // taxes, payroll, notaries, used vehicle, partial construction services,
                        // payments, foreign trade, INE, fiscal legends, and finally carta porte
                        // through the helper.
                        textWritter.WriteStartElement("cfdi:Complemento");
                        #region Impuestos locales
                        // Local taxes: version is required. Both totals are nullable and written
                        // only when they hold a value, always with two fixed decimals regardless
                        // of CantidadDecimales.
                        if(comprobante.Complemento.ImpuestosLocales != null)
                        {
                            textWritter.WriteStartElement("implocal:ImpuestosLocales");
                            textWritter.WriteStartAttribute("version");
                            textWritter.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            textWritter.WriteEndAttribute();

                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            {
                                textWritter.WriteStartAttribute("TotaldeRetenciones");
                                // Example: a total of 1234.5 becomes "1,234.50" under a
                                // comma-grouping culture and "1234.50" after the Replace.
                                textWritter.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                                textWritter.WriteEndAttribute();
                            }

                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            {
                                textWritter.WriteStartAttribute("TotaldeTraslados");
                                textWritter.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                                textWritter.WriteEndAttribute();
                            }

                            // RetencionesLocales and TrasladosLocales must be non-null lists
                            // because Count is read directly. Each item is written as its own
                            // element, named in the plural, carrying the tax name, rate and amount
                            // with two decimals.
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                foreach(var r in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    textWritter.WriteStartElement("implocal:RetencionesLocales");
                                    textWritter.WriteStartAttribute("ImpLocRetenido");
                                    textWritter.WriteString(r.ImpLocRetenido.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("TasadeRetencion");
                                    textWritter.WriteString(r.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("Importe");
                                    textWritter.WriteString(r.Importe.ToString("N2").Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteEndElement();
                                }
                            }
                            // Transfers follow the same pattern as retentions and are written
                            // after all of them.
                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                foreach (var r in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    textWritter.WriteStartElement("implocal:TrasladosLocales");
                                    textWritter.WriteStartAttribute("ImpLocTrasladado");
                                    textWritter.WriteString(r.ImpLocTrasladado.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("TasadeTraslado");
                                    textWritter.WriteString(r.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("Importe");
                                    textWritter.WriteString(r.Importe.ToString("N2").Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteEndElement();
                                }
                            }
                            textWritter.WriteEndElement();
                        }

                        #endregion

                        #region Nómina

                        // One nomina12:Nomina element per payroll entry; an empty list writes
                        // nothing in this section.
                        if (comprobante.Complemento.NominaEntity12 != null)
                        {
                            foreach (var n in comprobante.Complemento.NominaEntity12)
                            {
                                textWritter.WriteStartElement("nomina12:Nomina");
                                // Version, TipoNomina and the three dates are always written;
                                // Version and TipoNomina are trimmed and must be non-null.
                                textWritter.WriteStartAttribute("Version");
                                textWritter.WriteString(n.Version.Trim());
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("TipoNomina");
                                textWritter.WriteString(n.TipoNomina.Trim());
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("FechaPago");
                                // Payroll dates use yyyy-MM-dd with no time part.
                                textWritter.WriteString(n.FechaPago.ToString("yyyy-MM-dd"));
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("FechaInicialPago");
                                textWritter.WriteString(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("FechaFinalPago");
                                textWritter.WriteString(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("NumDiasPagados");
                                // Days paid use three fixed decimals: 15 is written as "15.000"
                                // and 15.5 as "15.500".
                                textWritter.WriteString(n.NumDiasPagados.ToString("N3").Replace(",", ""));
                                textWritter.WriteEndAttribute();

                                // Payroll totals are omitted only when exactly zero; any non-zero
                                // value, negative included, is written.
                                if (n.TotalPercepciones != 0)
                                {
                                    textWritter.WriteStartAttribute("TotalPercepciones");
                                    textWritter.WriteString(n.TotalPercepciones.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();
                                }

                                if (n.TotalDeducciones != 0)
                                {
                                    textWritter.WriteStartAttribute("TotalDeducciones");
                                    textWritter.WriteString(n.TotalDeducciones.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();
                                }

                                // TotalOtrosPagos is considered only when there are other
                                // payments. A non-zero total is always written; a zero total is
                                // written only when the list holds exactly one payment whose
                                // TipoOtroPago is "002". With two decimals that case yields
                                // "0.00", and every other zero case leaves the attribute out.
                                if(n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                                {
                                    if (n.TotalOtrosPagos != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalOtrosPagos");
                                        textWritter.WriteString(n.TotalOtrosPagos.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    } else
                                    {
                                        if(n.OtrosPagos.Count == 1 && n.OtrosPagos[0].TipoOtroPago == "002" && n.TotalOtrosPagos == 0)
                                        {
                                            textWritter.WriteStartAttribute("TotalOtrosPagos");
                                            textWritter.WriteString(n.TotalOtrosPagos.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }
                                    }
                                }

                                #region Emisor
                                // Payroll issuer: Curp, RegistroPatronal and RfcPatronOrigen are
                                // optional and written untrimmed. EntidadSNCF, when present,
                                // always writes OrigenRecurso and MontoRecursoPropio.
                                if (n.Emisor != null)
                                {
                                    textWritter.WriteStartElement("nomina12:Emisor");
                                    if(!string.IsNullOrEmpty(n.Emisor.Curp))
                                    {
                                        textWritter.WriteStartAttribute("Curp");
                                        textWritter.WriteString(n.Emisor.Curp);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Emisor.RegistroPatronal))
                                    {
                                        textWritter.WriteStartAttribute("RegistroPatronal");
                                        textWritter.WriteString(n.Emisor.RegistroPatronal);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Emisor.RfcPatronOrigen))
                                    {
                                        textWritter.WriteStartAttribute("RfcPatronOrigen");
                                        textWritter.WriteString(n.Emisor.RfcPatronOrigen);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if(n.Emisor.EntidadSNCF != null)
                                    {
                                        textWritter.WriteStartElement("nomina12:EntidadSNCF");
                                        textWritter.WriteStartAttribute("OrigenRecurso");
                                        textWritter.WriteString(n.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("MontoRecursoPropio");
                                        textWritter.WriteString(n.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }
                                #endregion

                                #region Receptor
                                // Payroll receiver: attributes follow a fixed order. TipoContrato,
                                // TipoRegimen, NumEmpleado, PeriodicidadPago and ClaveEntFed are
                                // always written and must be non-null where they are trimmed; the
                                // rest are optional.
                                if (n.Receptor != null)
                                {
                                    textWritter.WriteStartElement("nomina12:Receptor");
                                    if(!string.IsNullOrEmpty(n.Receptor.Curp))
                                    {
                                        textWritter.WriteStartAttribute("Curp");
                                        textWritter.WriteString(n.Receptor.Curp.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.NumSeguridadSocial))
                                    {
                                        textWritter.WriteStartAttribute("NumSeguridadSocial");
                                        textWritter.WriteString(n.Receptor.NumSeguridadSocial.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    // new DateTime() equals DateTime.MinValue, so an unset start
                                    // date leaves the attribute out; a set date is written as
                                    // yyyy-MM-dd.
                                    if (n.Receptor.FechaInicioRelLaboral != new DateTime())
                                    {
                                        textWritter.WriteStartAttribute("FechaInicioRelLaboral");
                                        textWritter.WriteString(n.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.Antigüedad))
                                    {
                                        textWritter.WriteStartAttribute("Antigüedad");
                                        textWritter.WriteString(n.Receptor.Antigüedad.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    // TipoContrato is written without a null test or Trim, so it
                                    // goes out exactly as stored.
                                    textWritter.WriteStartAttribute("TipoContrato");
                                    textWritter.WriteString(n.Receptor.TipoContrato);
                                    textWritter.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n.Receptor.Sindicalizado))
                                    {
                                        textWritter.WriteStartAttribute("Sindicalizado");
                                        textWritter.WriteString(n.Receptor.Sindicalizado);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.TipoJornada))
                                    {
                                        textWritter.WriteStartAttribute("TipoJornada");
                                        textWritter.WriteString(n.Receptor.TipoJornada.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteStartAttribute("TipoRegimen");
                                    textWritter.WriteString(n.Receptor.TipoRegimen.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("NumEmpleado");
                                    textWritter.WriteString(n.Receptor.NumEmpleado);
                                    textWritter.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n.Receptor.Departamento))
                                    {
                                        textWritter.WriteStartAttribute("Departamento");
                                        textWritter.WriteString(n.Receptor.Departamento);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.Puesto))
                                    {
                                        textWritter.WriteStartAttribute("Puesto");
                                        textWritter.WriteString(n.Receptor.Puesto);
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.RiesgoPuesto))
                                    {
                                        textWritter.WriteStartAttribute("RiesgoPuesto");
                                        textWritter.WriteString(n.Receptor.RiesgoPuesto.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteStartAttribute("PeriodicidadPago");
                                    textWritter.WriteString(n.Receptor.PeriodicidadPago);
                                    textWritter.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n.Receptor.Banco))
                                    {
                                        textWritter.WriteStartAttribute("Banco");
                                        textWritter.WriteString(n.Receptor.Banco.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n.Receptor.CuentaBancaria))
                                    {
                                        textWritter.WriteStartAttribute("CuentaBancaria");
                                        textWritter.WriteString(n.Receptor.CuentaBancaria.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    // Salary bases are omitted when zero and otherwise use the
                                    // shared decimal format.
                                    if (n.Receptor.SalarioBaseCotApor != 0)
                                    {
                                        textWritter.WriteStartAttribute("SalarioBaseCotApor");
                                        textWritter.WriteString(n.Receptor.SalarioBaseCotApor.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (n.Receptor.SalarioDiarioIntegrado != 0)
                                    {
                                        textWritter.WriteStartAttribute("SalarioDiarioIntegrado");
                                        textWritter.WriteString(n.Receptor.SalarioDiarioIntegrado.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteStartAttribute("ClaveEntFed");
                                    textWritter.WriteString(n.Receptor.ClaveEntFed.Trim());
                                    textWritter.WriteEndAttribute();

                                    if (n.Receptor.SubContrataciones != null && n.Receptor.SubContrataciones.Count > 0)
                                    {
                                        // Each subcontratación is a SubContratacion element of its own.
                                        foreach (var sc in n.Receptor.SubContrataciones)
                                        {
                                            // PorcentajeTiempo uses the shared format, so 50 with
                                            // two decimals is "50.00". These are child elements,
                                            // so they come after every Receptor attribute.
                                            textWritter.WriteStartElement("nomina12:SubContratacion");
                                            textWritter.WriteStartAttribute("RfcLabora");
                                            textWritter.WriteString(sc.RfcLabora.Trim());
                                            textWritter.WriteEndAttribute();

                                            textWritter.WriteStartAttribute("PorcentajeTiempo");
                                            textWritter.WriteString(sc.PorcentajeTiempo.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                            textWritter.WriteEndElement();
                                        }
                                    }

                                    textWritter.WriteEndElement();
                                }
                                #endregion

                                #region Percepciones
                                // Percepciones is written only when the object exists and its list
                                // has entries; a non-null Percepciones whose inner list is null
                                // throws.
                                if (n.Percepciones != null && n.Percepciones.Percepciones.Count > 0)
                                {
                                    textWritter.WriteStartElement("nomina12:Percepciones");
                                    // The three category totals are omitted when zero.
                                    // TotalGravado and TotalExento are always written, so a
                                    // receipt with nothing exempt still has TotalExento "0.00"
                                    // with two decimals.
                                    if (n.Percepciones.TotalSueldos != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalSueldos");
                                        textWritter.WriteString(n.Percepciones.TotalSueldos.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.TotalSeparacionIndemnizacion != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                        textWritter.WriteString(n.Percepciones.TotalSeparacionIndemnizacion.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.TotalJubilacionPensionRetiro != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                        textWritter.WriteString(n.Percepciones.TotalJubilacionPensionRetiro.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }
                                    
                                    textWritter.WriteStartAttribute("TotalGravado");
                                    textWritter.WriteString(n.Percepciones.TotalGravado.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("TotalExento");
                                    textWritter.WriteString(n.Percepciones.TotalExento.ToString(formatDecimales).Replace(",", ""));
                                    textWritter.WriteEndAttribute();

                                    // Each percepción writes type, key, concept and both amounts.
                                    // The type goes through ToString, so it is written as text
                                    // whichever form it is stored in.
                                    foreach (var p in n.Percepciones.Percepciones)
                                    {
                                        textWritter.WriteStartElement("nomina12:Percepcion");

                                        textWritter.WriteStartAttribute("TipoPercepcion");
                                        textWritter.WriteString(p.TipoPercepcion.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Clave");
                                        textWritter.WriteString(p.Clave);
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Concepto");
                                        textWritter.WriteString(p.Concepto);
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("ImporteGravado");
                                        textWritter.WriteString(p.ImporteGravado.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("ImporteExento");
                                        textWritter.WriteString(p.ImporteExento.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        // AccionesOTitulos and HorasExtra are children of one
                                        // percepción and are closed before the next percepción
                                        // starts.
                                        if (p.AccionesOTitulos != null)
                                        {
                                            textWritter.WriteStartElement("nomina12:AccionesOTitulos");
                                            textWritter.WriteStartAttribute("ValorMercado");
                                            textWritter.WriteString(p.AccionesOTitulos.ValorMercado.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();

                                            textWritter.WriteStartAttribute("PrecioAlOtorgarse");
                                            textWritter.WriteString(p.AccionesOTitulos.PrecioAlOtorgarse.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();

                                            textWritter.WriteEndElement();
                                        }

                                        if (p.HorasExtra != null && p.HorasExtra.Count > 0)
                                        {
                                            foreach(var he in p.HorasExtra)
                                            {
                                                textWritter.WriteStartElement("nomina12:HorasExtra");
                                                textWritter.WriteStartAttribute("Dias");
                                                // Dias and HorasExtra use the default ToString with
                                                // no fixed decimals; only ImportePagado uses the
                                                // shared format.
                                                textWritter.WriteString(he.Dias.ToString());
                                                textWritter.WriteEndAttribute();

                                                textWritter.WriteStartAttribute("TipoHoras");
                                                textWritter.WriteString(he.TipoHoras);
                                                textWritter.WriteEndAttribute();

                                                textWritter.WriteStartAttribute("HorasExtra");
                                                textWritter.WriteString(he.HorasExtra.ToString());
                                                textWritter.WriteEndAttribute();

                                                textWritter.WriteStartAttribute("ImportePagado");
                                                textWritter.WriteString(he.ImportePagado.ToString(formatDecimales).Replace(",", ""));
                                                textWritter.WriteEndAttribute();

                                                textWritter.WriteEndElement();
                                            }
                                        }

                                        textWritter.WriteEndElement();
                                    }

                                    // JubilacionPensionRetiro and SeparacionIndemnizacion are
                                    // written after all Percepcion elements, still inside
                                    // Percepciones. The three optional amounts are left out when
                                    // zero; IngresoAcumulable and IngresoNoAcumulable are always
                                    // written.
                                    if (n.Percepciones.JubilacionPensionRetiro != null)
                                    {
                                        textWritter.WriteStartElement("nomina12:JubilacionPensionRetiro");
                                        if (n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                        {
                                            textWritter.WriteStartAttribute("TotalUnaExhibicion");
                                            textWritter.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (n.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                        {
                                            textWritter.WriteStartAttribute("TotalParcialidad");
                                            textWritter.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (n.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                        {
                                            textWritter.WriteStartAttribute("MontoDiario");
                                            textWritter.WriteString(n.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        textWritter.WriteStartAttribute("IngresoAcumulable");
                                        textWritter.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("IngresoNoAcumulable");
                                        textWritter.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteEndElement();
                                    }

                                    // All five severance attributes are always written.
                                    // NumAñosServicio uses the default ToString; the amounts use
                                    // the shared format.
                                    if (n.Percepciones.SeparacionIndemnizacion != null)
                                    {
                                        textWritter.WriteStartElement("nomina12:SeparacionIndemnizacion");
                                        textWritter.WriteStartAttribute("TotalPagado");
                                        textWritter.WriteString(n.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("NumAñosServicio");
                                        textWritter.WriteString(n.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("UltimoSueldoMensOrd");
                                        textWritter.WriteString(n.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("IngresoAcumulable");
                                        textWritter.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("IngresoNoAcumulable");
                                        textWritter.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                #endregion

                                #region Deducciones
                                // Deducciones needs the object and a non-empty list. Both totals
                                // are omitted when zero; each Deduccion writes type, key, concept
                                // and amount.
                                if(n.Deducciones != null && n.Deducciones.Deducciones.Count > 0) {
                                    textWritter.WriteStartElement("nomina12:Deducciones");
                                    if (n.Deducciones.TotalOtrasDeducciones != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalOtrasDeducciones");
                                        textWritter.WriteString(n.Deducciones.TotalOtrasDeducciones.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (n.Deducciones.TotalImpuestosRetenidos != 0)
                                    {
                                        textWritter.WriteStartAttribute("TotalImpuestosRetenidos");
                                        textWritter.WriteString(n.Deducciones.TotalImpuestosRetenidos.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();
                                    }

                                    foreach(var d in n.Deducciones.Deducciones)
                                    {
                                        textWritter.WriteStartElement("nomina12:Deduccion");
                                        textWritter.WriteStartAttribute("TipoDeduccion");
                                        textWritter.WriteString(d.TipoDeduccion.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Clave");
                                        textWritter.WriteString(d.Clave);
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Concepto");
                                        textWritter.WriteString(d.Concepto);
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Importe");
                                        textWritter.WriteString(d.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                #endregion

                                #region Otros pagos
                                // OtrosPagos uses the same non-empty test as the TotalOtrosPagos
                                // attribute above. Clave and Concepto go through ToString, so they
                                // must be non-null.
                                if(n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                                {
                                    textWritter.WriteStartElement("nomina12:OtrosPagos");
                                    foreach(var op in n.OtrosPagos)
                                    {
                                        textWritter.WriteStartElement("nomina12:OtroPago");
                                        textWritter.WriteStartAttribute("TipoOtroPago");
                                        textWritter.WriteString(op.TipoOtroPago.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Clave");
                                        textWritter.WriteString(op.Clave.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Concepto");
                                        textWritter.WriteString(op.Concepto.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("Importe");
                                        textWritter.WriteString(op.Importe.ToString(formatDecimales).Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        // SubsidioAlEmpleo and CompensacionSaldosAFavor are
                                        // optional children of one OtroPago, written in that
                                        // order.
                                        if( op.SubsidioAlEmpleo != null)
                                        {
                                            textWritter.WriteStartElement("nomina12:SubsidioAlEmpleo");
                                            textWritter.WriteStartAttribute("SubsidioCausado");
                                            textWritter.WriteString(op.SubsidioAlEmpleo.SubsidioCausado.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                            textWritter.WriteEndElement();
                                        }

                                        if(op.CompensacionSaldosAFavor != null)
                                        {
                                            textWritter.WriteStartElement("nomina12:CompensacionSaldosAFavor");
                                            textWritter.WriteStartAttribute("SaldoAFavor");
                                            textWritter.WriteString(op.CompensacionSaldosAFavor.SaldoAFavor.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();

                                            // Año is written with the default ToString, while
                                            // SaldoAFavor and RemanenteSalFav use the shared
                                            // decimal format.
                                            textWritter.WriteStartAttribute("Año");
                                            textWritter.WriteString(op.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                            textWritter.WriteEndAttribute();

                                            textWritter.WriteStartAttribute("RemanenteSalFav");
                                            textWritter.WriteString(op.CompensacionSaldosAFavor.RemanenteSalFav.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                            textWritter.WriteEndElement();
                                        }


                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }

                                #endregion

                                #region Incapacidades
                                // One Incapacidad per entry inside Incapacidades; ImporteMonetario
                                // is left out when zero.
                                if(n.Incapacidades != null && n.Incapacidades.Count > 0)
                                {
                                    textWritter.WriteStartElement("nomina12:Incapacidades");
                                    foreach(var i in n.Incapacidades)
                                    {
                                        textWritter.WriteStartElement("nomina12:Incapacidad");
                                        textWritter.WriteStartAttribute("DiasIncapacidad");
                                        textWritter.WriteString(i.DiasIncapacidad.ToString().Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteStartAttribute("TipoIncapacidad");
                                        textWritter.WriteString(i.TipoIncapacidad.ToString());
                                        textWritter.WriteEndAttribute();

                                        if(i.ImporteMonetario != 0)
                                        {
                                            textWritter.WriteStartAttribute("ImporteMonetario");
                                            textWritter.WriteString(i.ImporteMonetario.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }
                                #endregion                             

                                // Closes this Nomina. Its children always follow the order Emisor,
                                // Receptor, Percepciones, Deducciones, OtrosPagos, Incapacidades,
                                // each present only when it has data.
                                textWritter.WriteEndElement();

                            }
                        }
                        
                        #endregion

                        #region Notarios Públicos
                        // Notary complement: Version is required. Its children follow the order
                        // DescInmuebles, DatosOperacion, DatosNotario, DatosEnajenante,
                        // DatosAdquiriente.
                        if (comprobante.Complemento.NotariosPublicos != null)
                        {
                            var np = comprobante.Complemento.NotariosPublicos;
                            textWritter.WriteStartElement("notariospublicos:NotariosPublicos");

                            textWritter.WriteStartAttribute("Version");
                            textWritter.WriteString(np.Version.Trim());
                            textWritter.WriteEndAttribute();

                            // DescInmuebles is opened unconditionally and closed after the list
                            // check, so with no inmuebles it is an empty element.
                            textWritter.WriteStartElement("notariospublicos:DescInmuebles");
                            if (np.DescInmuebles != null && np.DescInmuebles.Count > 0)
                            {
                                foreach (var des in np.DescInmuebles)
                                {
                                    textWritter.WriteStartElement("notariospublicos:DescInmueble");
                                    // Each property-address attribute is optional and trimmed, and
                                    // they keep the fixed order TipoInmueble through CodigoPostal.
                                    if (!string.IsNullOrEmpty(des.TipoInmueble))
                                    {
                                        textWritter.WriteStartAttribute("TipoInmueble");
                                        textWritter.WriteString(des.TipoInmueble.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Calle))
                                    {
                                        textWritter.WriteStartAttribute("Calle");
                                        textWritter.WriteString(des.Calle.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.NoExterior))
                                    {
                                        textWritter.WriteStartAttribute("NoExterior");
                                        textWritter.WriteString(des.NoExterior.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.NoInterior))
                                    {
                                        textWritter.WriteStartAttribute("NoInterior");
                                        textWritter.WriteString(des.NoInterior.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Colonia))
                                    {
                                        textWritter.WriteStartAttribute("Colonia");
                                        textWritter.WriteString(des.Colonia.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Localidad))
                                    {
                                        textWritter.WriteStartAttribute("Localidad");
                                        textWritter.WriteString(des.Localidad.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Referencia))
                                    {
                                        textWritter.WriteStartAttribute("Referencia");
                                        textWritter.WriteString(des.Referencia.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Municipio))
                                    {
                                        textWritter.WriteStartAttribute("Municipio");
                                        textWritter.WriteString(des.Municipio.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Estado))
                                    {
                                        textWritter.WriteStartAttribute("Estado");
                                        textWritter.WriteString(des.Estado.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.Pais))
                                    {
                                        textWritter.WriteStartAttribute("Pais");
                                        textWritter.WriteString(des.Pais.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(des.CodigoPostal))
                                    {
                                        textWritter.WriteStartAttribute("CodigoPostal");
                                        textWritter.WriteString(des.CodigoPostal.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    textWritter.WriteEndElement();
                                }
                            }
                            textWritter.WriteEndElement();
                            // Operation data is read from the property DatosOeracion and written
                            // as the element DatosOperacion.
                            if (np.DatosOeracion != null)
                            {
                                var doe = np.DatosOeracion;
                                textWritter.WriteStartElement("notariospublicos:DatosOperacion");
                                // Convert.ToString turns a null object into an empty string, so
                                // NumInstrumentoNotarial is omitted only when unset.
                                // FechaInstNotarial and the three amounts are always written, the
                                // amounts in the shared decimal format.
                                if (!string.IsNullOrEmpty(Convert.ToString(doe.NumInstrumentoNotarial)))
                                {
                                    textWritter.WriteStartAttribute("NumInstrumentoNotarial");
                                    textWritter.WriteString(Convert.ToString(doe.NumInstrumentoNotarial));
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteStartAttribute("FechaInstNotarial");
                                textWritter.WriteString(doe.FechaInstNotarial.ToString("yyyy-MM-dd"));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("MontoOperacion");
                                textWritter.WriteString(doe.MontoOperacion.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("Subtotal");
                                textWritter.WriteString(doe.Subtotal.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("IVA");
                                textWritter.WriteString(doe.IVA.ToString(formatDecimales).Replace(",", ""));
                                textWritter.WriteEndAttribute();
                                textWritter.WriteEndElement();
                            }
                            // Notary data: all four attributes are optional and written untrimmed.
                            if (np.DatosNotario != null)
                            {
                                var dn = np.DatosNotario;
                                textWritter.WriteStartElement("notariospublicos:DatosNotario");
                                if (!string.IsNullOrEmpty(dn.CURP))
                                {
                                    textWritter.WriteStartAttribute("CURP");
                                    textWritter.WriteString(dn.CURP);
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(Convert.ToString(dn.NumNotaria)))
                                {
                                    textWritter.WriteStartAttribute("NumNotaria");
                                    textWritter.WriteString(Convert.ToString(dn.NumNotaria));
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(dn.EntidadFederativa))
                                {
                                    textWritter.WriteStartAttribute("EntidadFederativa");
                                    textWritter.WriteString(dn.EntidadFederativa);
                                    textWritter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(dn.Adscripcion))
                                {
                                    textWritter.WriteStartAttribute("Adscripcion");
                                    textWritter.WriteString(dn.Adscripcion);
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();
                            }
                            // Seller data: CoproSocConyugalE is always written and falls back to
                            // "No" when null or empty. A single seller and a list of co-owner
                            // sellers can both be written; the list goes inside a
                            // DatosEnajenantesCopSC wrapper.
                            if (np.DatosEnajenante != null)
                            {
                                var dn = np.DatosEnajenante;
                                textWritter.WriteStartElement("notariospublicos:DatosEnajenante");
                                textWritter.WriteStartAttribute("CoproSocConyugalE");
                                if (!string.IsNullOrEmpty(dn.CoproSocConyugalE))
                                {
                                    textWritter.WriteString(dn.CoproSocConyugalE);
                                }
                                else
                                {
                                    textWritter.WriteString("No");
                                }
                                textWritter.WriteEndAttribute();
                                if (dn.DatosUnEnajenante != null)
                                {
                                    var due = dn.DatosUnEnajenante;
                                    textWritter.WriteStartElement("notariospublicos:DatosUnEnajenante");
                                    if (!string.IsNullOrEmpty(due.Nombre))
                                    {
                                        textWritter.WriteStartAttribute("Nombre");
                                        textWritter.WriteString(due.Nombre);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(due.ApellidoPaterno))
                                    {
                                        textWritter.WriteStartAttribute("ApellidoPaterno");
                                        textWritter.WriteString(due.ApellidoPaterno);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(due.ApellidoMaterno))
                                    {
                                        textWritter.WriteStartAttribute("ApellidoMaterno");
                                        textWritter.WriteString(due.ApellidoMaterno);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(due.RFC))
                                    {
                                        textWritter.WriteStartAttribute("RFC");
                                        textWritter.WriteString(due.RFC);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(due.CURP))
                                    {
                                        textWritter.WriteStartAttribute("CURP");
                                        textWritter.WriteString(due.CURP);
                                        textWritter.WriteEndAttribute();
                                    }
                                    textWritter.WriteEndElement();
                                }
                                if (dn.DatosEnajenanteCopSC != null && dn.DatosEnajenanteCopSC.Count > 0)
                                {
                                    textWritter.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");
                                    foreach (var due in dn.DatosEnajenanteCopSC)
                                    {
                                        textWritter.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");
                                        if (!string.IsNullOrEmpty(due.Nombre))
                                        {
                                            textWritter.WriteStartAttribute("Nombre");
                                            textWritter.WriteString(due.Nombre);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(due.ApellidoPaterno))
                                        {
                                            textWritter.WriteStartAttribute("ApellidoPaterno");
                                            textWritter.WriteString(due.ApellidoPaterno);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(due.ApellidoMaterno))
                                        {
                                            textWritter.WriteStartAttribute("ApellidoMaterno");
                                            textWritter.WriteString(due.ApellidoMaterno);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(due.RFC))
                                        {
                                            textWritter.WriteStartAttribute("RFC");
                                            textWritter.WriteString(due.RFC);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(due.CURP))
                                        {
                                            textWritter.WriteStartAttribute("CURP");
                                            textWritter.WriteString(due.CURP);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(due.Porcentaje.ToString(formatDecimales).Replace(",", "")))
                                        {
                                            // Each co-owner seller's percentage uses the shared
                                            // format, so 50 with two decimals becomes "50.00".
                                            textWritter.WriteStartAttribute("Porcentaje");
                                            textWritter.WriteString(due.Porcentaje.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }
                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }
                                textWritter.WriteEndElement();
                            }
                            // Buyer data mirrors the seller block, except that CoproSocConyugalE
                            // is optional here and has no default.
                            if (np.DatosAdquiriente != null)
                            {
                                var dn = np.DatosAdquiriente;
                                textWritter.WriteStartElement("notariospublicos:DatosAdquiriente");
                                if (!string.IsNullOrEmpty(dn.CoproSocConyugalE))
                                {
                                    textWritter.WriteStartAttribute("CoproSocConyugalE");
                                    textWritter.WriteString(dn.CoproSocConyugalE);
                                    textWritter.WriteEndAttribute();
                                }
                                if (dn.DatosUnAdquiriente != null)
                                {
                                    var a = dn.DatosUnAdquiriente;
                                    textWritter.WriteStartElement("notariospublicos:DatosUnAdquiriente");
                                    if (!string.IsNullOrEmpty(a.Nombre))
                                    {
                                        textWritter.WriteStartAttribute("Nombre");
                                        textWritter.WriteString(a.Nombre);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(a.ApellidoPaterno))
                                    {
                                        textWritter.WriteStartAttribute("ApellidoPaterno");
                                        textWritter.WriteString(a.ApellidoPaterno);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(a.ApellidoMaterno))
                                    {
                                        textWritter.WriteStartAttribute("ApellidoMaterno");
                                        textWritter.WriteString(a.ApellidoMaterno);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(a.RFC))
                                    {
                                        textWritter.WriteStartAttribute("RFC");
                                        textWritter.WriteString(a.RFC);
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(a.CURP))
                                    {
                                        textWritter.WriteStartAttribute("CURP");
                                        textWritter.WriteString(a.CURP);
                                        textWritter.WriteEndAttribute();
                                    }
                                    textWritter.WriteEndElement();
                                }
                                if (dn.DatosAdquirientesCopSC != null && dn.DatosAdquirientesCopSC.Count > 0)
                                {
                                    textWritter.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");
                                    foreach (var a in dn.DatosAdquirientesCopSC)
                                    {
                                        textWritter.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");
                                        if (!string.IsNullOrEmpty(a.Nombre))
                                        {
                                            textWritter.WriteStartAttribute("Nombre");
                                            textWritter.WriteString(a.Nombre);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(a.ApellidoPaterno))
                                        {
                                            textWritter.WriteStartAttribute("ApellidoPaterno");
                                            textWritter.WriteString(a.ApellidoPaterno);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(a.ApellidoMaterno))
                                        {
                                            textWritter.WriteStartAttribute("ApellidoMaterno");
                                            textWritter.WriteString(a.ApellidoMaterno);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(a.RFC))
                                        {
                                            textWritter.WriteStartAttribute("RFC");
                                            textWritter.WriteString(a.RFC);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(a.CURP))
                                        {
                                            textWritter.WriteStartAttribute("CURP");
                                            textWritter.WriteString(a.CURP);
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(a.Porcentaje.ToString(formatDecimales).Replace(",", "")))
                                        {
                                            // Each co-owner buyer's percentage uses the shared
                                            // decimal format, like the sellers'.
                                            textWritter.WriteStartAttribute("Porcentaje");
                                            textWritter.WriteString(a.Porcentaje.ToString(formatDecimales).Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }
                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }
                                textWritter.WriteEndElement();
                            }
                            // Closes NotariosPublicos after its five child groups.
                            textWritter.WriteEndElement();
                        }
                        #endregion

                        #region VehiculoUsado
                        // Used vehicle: attribute names are mostly lowercase. Version is trimmed,
                        // the two amounts and valor use the shared format, ClaveVehicular, Marca,
                        // Tipo and Modelo are always written untrimmed, and the three identifiers
                        // are optional.
                        if(comprobante.Complemento.VehiculoUsado != null)
                        {
                            var vu = comprobante.Complemento.VehiculoUsado;
                            textWritter.WriteStartElement("vehiculousado:VehiculoUsado");
                            textWritter.WriteStartAttribute("Version");
                            textWritter.WriteString(vu.Version.Trim());
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("montoAdquisicion");
                            textWritter.WriteString(vu.MontoAdquisicion.ToString(formatDecimales).Replace(",", ""));
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("montoEnajenacion");
                            textWritter.WriteString(vu.MontoEnajenacion.ToString(formatDecimales).Replace(",", ""));
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("claveVehicular");
                            textWritter.WriteString(vu.ClaveVehicular);
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("marca");
                            textWritter.WriteString(vu.Marca);
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("tipo");
                            textWritter.WriteString(vu.Tipo);
                            textWritter.WriteEndAttribute();
                            textWritter.WriteStartAttribute("modelo");
                            textWritter.WriteString(vu.Modelo);
                            textWritter.WriteEndAttribute();
                            if (!string.IsNullOrEmpty(vu.NumeroMotor))
                            {
                                textWritter.WriteStartAttribute("numeroMotor");
                                textWritter.WriteString(vu.NumeroMotor);
                                textWritter.WriteEndAttribute();
                            }
                            if(!string.IsNullOrEmpty(vu.NumeroSerie))
                            {
                                textWritter.WriteStartAttribute("numeroSerie");
                                textWritter.WriteString(vu.NumeroSerie);
                                textWritter.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(vu.NIV))
                            {
                                textWritter.WriteStartAttribute("NIV");
                                textWritter.WriteString(vu.NIV);
                                textWritter.WriteEndAttribute();
                            }
                            textWritter.WriteStartAttribute("valor");
                            textWritter.WriteString(vu.Valor.ToString(formatDecimales).Replace(",", ""));
                            textWritter.WriteEndAttribute();
                            // Customs data is written only when AduanaNumero has content; fecha is
                            // then always written from AduanaFecha as yyyy-MM-dd, and aduana is
                            // optional.
                            if(!string.IsNullOrEmpty(vu.AduanaNumero))
                            {
                                textWritter.WriteStartElement("vehiculousado:InformacionAduanera");
                                textWritter.WriteStartAttribute("numero");
                                textWritter.WriteString(vu.AduanaNumero);
                                textWritter.WriteEndAttribute();
                                textWritter.WriteStartAttribute("fecha");
                                textWritter.WriteString(vu.AduanaFecha.ToString("yyyy-MM-dd"));
                                textWritter.WriteEndAttribute();
                                if(!string.IsNullOrEmpty(vu.Aduana))
                                {
                                    textWritter.WriteStartAttribute("aduana");
                                    textWritter.WriteString(vu.Aduana);
                                    textWritter.WriteEndAttribute();
                                }
                                textWritter.WriteEndElement();
                            }

                            textWritter.WriteEndElement();
                        }
                        #endregion
                        
                        #region Servicios parciales de construccion
                        // One parcialesconstruccion element per entry; Version and NumPerLicoAut
                        // are required and trimmed.
                        if (comprobante.Complemento.ServiciosParciales != null)
                        {
                            foreach (var r in comprobante.Complemento.ServiciosParciales)
                            {
                                textWritter.WriteStartElement("servicioparcial:parcialesconstruccion");

                                textWritter.WriteStartAttribute("Version");
                                textWritter.WriteString(r.Version.Trim());
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("NumPerLicoAut");
                                textWritter.WriteString(r.NumPerLicoAut.Trim());
                                textWritter.WriteEndAttribute();

                                // Inmueble is written only when the entry has one. Calle,
                                // Municipio, Estado and CodigoPostal are required; the other
                                // address parts are optional.
                                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null && r.Inmueble != null)
                                {
                                    textWritter.WriteStartElement("servicioparcial:Inmueble");
                                    textWritter.WriteStartAttribute("Calle");
                                    textWritter.WriteString(r.Inmueble.Calle.Trim());
                                    textWritter.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(r.Inmueble.NoExterior))
                                    {
                                        textWritter.WriteStartAttribute("NoExterior");
                                        textWritter.WriteString(r.Inmueble.NoExterior.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(r.Inmueble.NoInterior))
                                    {
                                        textWritter.WriteStartAttribute("NoInterior");
                                        textWritter.WriteString(r.Inmueble.NoInterior.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(r.Inmueble.Colonia))
                                    {
                                        textWritter.WriteStartAttribute("Colonia");
                                        textWritter.WriteString(r.Inmueble.Colonia.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(r.Inmueble.Localidad))
                                    {
                                        textWritter.WriteStartAttribute("Localidad");
                                        textWritter.WriteString(r.Inmueble.Localidad.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(r.Inmueble.Referencia))
                                    {
                                        textWritter.WriteStartAttribute("Referencia");
                                        textWritter.WriteString(r.Inmueble.Referencia.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    textWritter.WriteStartAttribute("Municipio");
                                    textWritter.WriteString(r.Inmueble.Municipio.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("Estado");
                                    textWritter.WriteString(r.Inmueble.Estado.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteStartAttribute("CodigoPostal");
                                    textWritter.WriteString(r.Inmueble.CodigoPostal.Trim());
                                    textWritter.WriteEndAttribute();

                                    textWritter.WriteEndElement();

                                }
                                textWritter.WriteEndElement();
                            }
                        }
                        #endregion

                        #region Pagos
                        // Payments block: written only for a non-empty Pagos list, the same test
                        // that declared pago20 on the root. Version is optional.
                        if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        {
                            textWritter.WriteStartElement("pago20:Pagos");
                            if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                            {
                                textWritter.WriteStartAttribute("Version");
                                textWritter.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                                textWritter.WriteEndAttribute();
                            }

                            // For each payment a pago20:Totales element is written first, built
                            // from that payment's own Totales, and then its pago20:Pago; with two
                            // payments the output alternates Totales, Pago, Totales, Pago. Totales
                            // must be non-null.
                            foreach (var r in comprobante.Complemento.RecepcionPagos.Pagos)
                            {
                                textWritter.WriteStartElement("pago20:Totales");
                                // Each total is written only when positive. Convert.ToDecimal
                                // turns the stored value into a decimal before the shared format
                                // is applied, so a TotalTrasladosBaseIVA16 of 1000 with two
                                // decimals is written as "1000.00".
                                if (r.Totales.TotalRetencionesIVA > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalRetencionesIVA");
                                    textWritter.WriteString(Convert.ToDecimal( r.Totales.TotalRetencionesIVA).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalRetencionesISR > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalRetencionesISR");
                                    textWritter.WriteString(Convert.ToDecimal( r.Totales.TotalRetencionesISR).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalRetencionesIEPS > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalRetencionesIEPS");
                                    textWritter.WriteString(Convert.ToDecimal( r.Totales.TotalRetencionesIEPS).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosBaseIVA16 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosBaseIVA16");
                                    textWritter.WriteString(Convert.ToDecimal( r.Totales.TotalTrasladosBaseIVA16).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosImpuestoIVA16 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosImpuestoIVA16");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosImpuestoIVA16).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosBaseIVA8 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosBaseIVA8");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosBaseIVA8).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosImpuestoIVA8 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosImpuestoIVA8");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosImpuestoIVA8).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosBaseIVA0 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosBaseIVA0");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosBaseIVA0).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosImpuestoIVA0 > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosImpuestoIVA0");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosImpuestoIVA0).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.TotalTrasladosBaseIVAExento > 0)
                                {
                                    textWritter.WriteStartAttribute("TotalTrasladosBaseIVAExento");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.TotalTrasladosBaseIVAExento).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.Totales.MontoTotalPagos > 0)
                                {
                                    textWritter.WriteStartAttribute("MontoTotalPagos");
                                    textWritter.WriteString(Convert.ToDecimal(r.Totales.MontoTotalPagos).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                textWritter.WriteEndElement();   

                                // Pago attributes come from string properties; each is optional
                                // and trimmed.
                                textWritter.WriteStartElement("pago20:Pago");
                                if (!string.IsNullOrEmpty(r.FechaPago))
                                {
                                    textWritter.WriteStartAttribute("FechaPago");
                                    textWritter.WriteString(r.FechaPago.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.FormaDePagoP))
                                {
                                    textWritter.WriteStartAttribute("FormaDePagoP");
                                    textWritter.WriteString(r.FormaDePagoP.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.MonedaP))
                                {
                                    textWritter.WriteStartAttribute("MonedaP");
                                    textWritter.WriteString(r.MonedaP.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.TipoCambioP))
                                {
                                    textWritter.WriteStartAttribute("TipoCambioP");
                                    // The exchange-rate text "1" or "1.000000" is written as "1".
                                    // Anything else is parsed with Convert.ToDecimal and given six
                                    // decimals, so "17.5" becomes "17.500000" and "1.0" becomes
                                    // "1.000000". Text that does not parse throws, and the catch
                                    // rethrows it.
                                    if (r.TipoCambioP == "1.000000" || r.TipoCambioP == "1")
                                        textWritter.WriteString("1");
                                    else textWritter.WriteString(Convert.ToDecimal(r.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.Monto))
                                {
                                    textWritter.WriteStartAttribute("Monto");
                                    // Monto is stored as text, parsed and reformatted: "1500" with
                                    // two decimals becomes "1500.00".
                                    textWritter.WriteString(Convert.ToDecimal(r.Monto).ToString(formatDecimales).Replace(",", "").Trim());
                                    textWritter.WriteEndAttribute();

                                }

                                // The remaining bank and payment-chain attributes are copied as
                                // trimmed text with no reformatting.
                                if (!string.IsNullOrEmpty(r.NumOperacion))
                                {
                                    textWritter.WriteStartAttribute("NumOperacion");
                                    textWritter.WriteString(r.NumOperacion.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.RfcEmisorCtaOrd))
                                {
                                    textWritter.WriteStartAttribute("RfcEmisorCtaOrd");
                                    textWritter.WriteString(r.RfcEmisorCtaOrd.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.NomBancoOrdExt))
                                {
                                    textWritter.WriteStartAttribute("NomBancoOrdExt");
                                    textWritter.WriteString(r.NomBancoOrdExt.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.CtaOrdenante))
                                {
                                    textWritter.WriteStartAttribute("CtaOrdenante");
                                    textWritter.WriteString(r.CtaOrdenante.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.RfcEmisorCtaBen))
                                {
                                    textWritter.WriteStartAttribute("RfcEmisorCtaBen");
                                    textWritter.WriteString(r.RfcEmisorCtaBen.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.CtaBeneficiario))
                                {
                                    textWritter.WriteStartAttribute("CtaBeneficiario");
                                    textWritter.WriteString(r.CtaBeneficiario.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.TipoCadPago))
                                {
                                    textWritter.WriteStartAttribute("TipoCadPago");
                                    textWritter.WriteString(r.TipoCadPago.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.CertPago))
                                {
                                    textWritter.WriteStartAttribute("CertPago");
                                    textWritter.WriteString(r.CertPago.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.CadPago))
                                {
                                    textWritter.WriteStartAttribute("CadPago");
                                    textWritter.WriteString(r.CadPago.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(r.SelloPago))
                                {
                                    textWritter.WriteStartAttribute("SelloPago");
                                    textWritter.WriteString(r.SelloPago.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                // One DoctoRelacionado per document; a null Documentos list writes
                                // none.
                                if (r.Documentos != null)
                                {
                                    foreach (var r2 in r.Documentos)
                                    {
                                        textWritter.WriteStartElement("pago20:DoctoRelacionado");

                                        if (!string.IsNullOrEmpty(r2.IdDocumento))
                                        {
                                            textWritter.WriteStartAttribute("IdDocumento");
                                            textWritter.WriteString(r2.IdDocumento.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.Serie))
                                        {
                                            textWritter.WriteStartAttribute("Serie");
                                            textWritter.WriteString(r2.Serie.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.Folio))
                                        {
                                            textWritter.WriteStartAttribute("Folio");
                                            textWritter.WriteString(r2.Folio.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.MonedaDR))
                                        {
                                            textWritter.WriteStartAttribute("MonedaDR");
                                            textWritter.WriteString(r2.MonedaDR.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.TipoCambioDR))
                                        {
                                            // EquivalenciaDR is written from TipoCambioDR, with
                                            // the same "1" shortcut and six-decimal rule as
                                            // TipoCambioP.
                                            textWritter.WriteStartAttribute("EquivalenciaDR");
                                            if (r2.TipoCambioDR == "1.000000" || r2.TipoCambioDR == "1")
                                                textWritter.WriteString("1");
                                            else textWritter.WriteString(Convert.ToDecimal(r2.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.NumParcialidad))
                                        {
                                            textWritter.WriteStartAttribute("NumParcialidad");
                                            textWritter.WriteString(r2.NumParcialidad.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        // Previous balance, amount paid and remaining balance are
                                        // parsed from text and written in the shared decimal
                                        // format.
                                        if (!string.IsNullOrEmpty(r2.ImpSaldoAnt))
                                        {
                                            textWritter.WriteStartAttribute("ImpSaldoAnt");
                                            textWritter.WriteString(Convert.ToDecimal(r2.ImpSaldoAnt).ToString(formatDecimales).Replace(",", "").Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.ImpPagado))
                                        {
                                            textWritter.WriteStartAttribute("ImpPagado");
                                            textWritter.WriteString(Convert.ToDecimal(r2.ImpPagado).ToString(formatDecimales).Replace(",", "").Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.ImpSaldoInsoluto))
                                        {
                                            textWritter.WriteStartAttribute("ImpSaldoInsoluto");
                                            textWritter.WriteString(Convert.ToDecimal(r2.ImpSaldoInsoluto).ToString(formatDecimales).Replace(",", "").Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(r2.ObjetoImpDR))
                                        {
                                            textWritter.WriteStartAttribute("ObjetoImpDR");
                                            textWritter.WriteString(r2.ObjetoImpDR.ToString().Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        // ImpuestosDR writes RetencionesDR before TrasladosDR;
                                        // each list object, when present, must hold a non-null
                                        // inner list.
                                        if (r2.ImpuestosDR != null)
                                        {
                                            textWritter.WriteStartElement("pago20:ImpuestosDR");
                                            if (r2.ImpuestosDR.Retenciones != null && r2.ImpuestosDR.Retenciones.Retencion.Count > 0)
                                            {
                                                textWritter.WriteStartElement("pago20:RetencionesDR");
                                                foreach (var r3 in r2.ImpuestosDR.Retenciones.Retencion)
                                                {
                                                    textWritter.WriteStartElement("pago20:RetencionDR");
                                                    if (!string.IsNullOrEmpty(r3.Base.ToString()))
                                                    {
                                                        // BaseDR and ImporteDR use the shared decimal
                                                        // format, while TasaOCuotaDR gets six decimals with
                                                        // commas removed.
                                                        textWritter.WriteStartAttribute("BaseDR");
                                                        textWritter.WriteString(r3.Base.ToString(formatDecimales).Replace(",", "").Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.Impuesto))
                                                    {
                                                        textWritter.WriteStartAttribute("ImpuestoDR");
                                                        textWritter.WriteString(r3.Impuesto.Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.TipoFactor))
                                                    {
                                                        textWritter.WriteStartAttribute("TipoFactorDR");
                                                        textWritter.WriteString(r3.TipoFactor.Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.TasaOCuota.ToString()))
                                                    {
                                                        textWritter.WriteStartAttribute("TasaOCuotaDR");
                                                        textWritter.WriteString(r3.TasaOCuota.ToString("N6").Replace(",", ""));
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.Importe.ToString()))
                                                    {
                                                        textWritter.WriteStartAttribute("ImporteDR");
                                                        textWritter.WriteString(r3.Importe.ToString(formatDecimales).Replace(",", "").Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    textWritter.WriteEndElement();
                                                }
                                                textWritter.WriteEndElement();
                                            }

                                            if (r2.ImpuestosDR.Traslados != null && r2.ImpuestosDR.Traslados.Traslado.Count > 0)
                                            {
                                                textWritter.WriteStartElement("pago20:TrasladosDR");
                                                foreach (var r3 in r2.ImpuestosDR.Traslados.Traslado)
                                                {
                                                    textWritter.WriteStartElement("pago20:TrasladoDR");
                                                    if (!string.IsNullOrEmpty(r3.Base.ToString()))
                                                    {
                                                        textWritter.WriteStartAttribute("BaseDR");
                                                        textWritter.WriteString(r3.Base.ToString(formatDecimales).Replace(",", "").Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.Impuesto))
                                                    {
                                                        textWritter.WriteStartAttribute("ImpuestoDR");
                                                        textWritter.WriteString(r3.Impuesto.Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.TipoFactor))
                                                    {
                                                        textWritter.WriteStartAttribute("TipoFactorDR");
                                                        textWritter.WriteString(r3.TipoFactor.Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.TasaOCuota.ToString()))
                                                    {
                                                        textWritter.WriteStartAttribute("TasaOCuotaDR");
                                                        textWritter.WriteString(r3.TasaOCuota.ToString("N6").Replace(",", ""));
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(r3.Importe.ToString()))
                                                    {
                                                        textWritter.WriteStartAttribute("ImporteDR");
                                                        textWritter.WriteString(r3.Importe.ToString(formatDecimales).Replace(",", "").Trim());
                                                        textWritter.WriteEndAttribute();
                                                    }
                                                    textWritter.WriteEndElement();
                                                }
                                                textWritter.WriteEndElement();
                                            }

                                            textWritter.WriteEndElement();
                                        }

                                        textWritter.WriteEndElement();
                                    }
                                }

                                // ImpuestosP: one element per entry in Impuestos, written after
                                // all DoctoRelacionado elements of the payment.
                                if (r.Impuestos != null)
                                {
                                    foreach (var r2 in r.Impuestos)
                                    {
                                        textWritter.WriteStartElement("pago20:ImpuestosP");
                                        if (r2.Retenciones != null && r2.Retenciones.Count > 0)
                                        {
                                            textWritter.WriteStartElement("pago20:RetencionesP");
                                            foreach (var r3 in r2.Retenciones)
                                            {
                                                textWritter.WriteStartElement("pago20:RetencionP");
                                                if (!string.IsNullOrEmpty(r3.Impuesto))
                                                {
                                                    textWritter.WriteStartAttribute("ImpuestoP");
                                                    textWritter.WriteString(r3.Impuesto.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(r3.Importe))
                                                {
                                                    // Payment-level tax amounts are text written after
                                                    // trimming, with no reparsing, so "16.5" stays
                                                    // "16.5" while the related-document amounts above
                                                    // are reformatted.
                                                    textWritter.WriteStartAttribute("ImporteP");
                                                    textWritter.WriteString(r3.Importe.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                textWritter.WriteEndElement();
                                            }
                                            textWritter.WriteEndElement();
                                        }

                                        if (r2.Traslados != null && r2.Traslados.Count > 0)
                                        {
                                            textWritter.WriteStartElement("pago20:TrasladosP");
                                            foreach (var r3 in r2.Traslados)
                                            {
                                                textWritter.WriteStartElement("pago20:TrasladoP");
                                                if (!string.IsNullOrEmpty(r3.Base))
                                                {
                                                    textWritter.WriteStartAttribute("BaseP");
                                                    textWritter.WriteString(r3.Base.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(r3.Impuesto))
                                                {
                                                    textWritter.WriteStartAttribute("ImpuestoP");
                                                    textWritter.WriteString(r3.Impuesto.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(r3.TipoFactor))
                                                {
                                                    textWritter.WriteStartAttribute("TipoFactorP");
                                                    textWritter.WriteString(r3.TipoFactor.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(r3.TasaOCuota))
                                                {
                                                    textWritter.WriteStartAttribute("TasaOCuotaP");
                                                    textWritter.WriteString(r3.TasaOCuota.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(r3.Importe))
                                                {
                                                    textWritter.WriteStartAttribute("ImporteP");
                                                    textWritter.WriteString(r3.Importe.Trim());
                                                    textWritter.WriteEndAttribute();
                                                }
                                                textWritter.WriteEndElement();
                                            }
                                            textWritter.WriteEndElement();
                                        }

                                        textWritter.WriteEndElement();
                                    }
                                }

                                // Closes Pago; the end after the loop closes Pagos.
                                textWritter.WriteEndElement();
                            }

                            textWritter.WriteEndElement();
                        }
                        #endregion

                        #region Comercio exterior
                        // One cce11:ComercioExterior per entry. Version and TipoOperacion are
                        // required; the rest are optional, with CertificadoOrigen and Subdivision
                        // written through ToString when non-null.
                        if (comprobante.Complemento.ComercioExterior != null)
                        {
                            foreach (var ce in comprobante.Complemento.ComercioExterior)
                            {
                                textWritter.WriteStartElement("cce11:ComercioExterior");
                                textWritter.WriteStartAttribute("Version");
                                textWritter.WriteString(ce.Version.Trim());
                                textWritter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ce.MotivoTraslado))
                                {
                                    textWritter.WriteStartAttribute("MotivoTraslado");
                                    textWritter.WriteString(ce.MotivoTraslado.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                textWritter.WriteStartAttribute("TipoOperacion");
                                textWritter.WriteString(ce.TipoOperacion.Trim());
                                textWritter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                                {
                                    textWritter.WriteStartAttribute("ClaveDePedimento");
                                    textWritter.WriteString(ce.ClaveDePedimento.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (ce.CertificadoOrigen != null)
                                {
                                    textWritter.WriteStartAttribute("CertificadoOrigen");
                                    textWritter.WriteString(ce.CertificadoOrigen.ToString());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                                {
                                    textWritter.WriteStartAttribute("NumCertificadoOrigen");
                                    textWritter.WriteString(ce.NumCertificadoOrigen.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                                {
                                    textWritter.WriteStartAttribute("NumeroExportadorConfiable");
                                    textWritter.WriteString(ce.NumeroExportadorConfiable.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.Incoterm))
                                {
                                    textWritter.WriteStartAttribute("Incoterm");
                                    textWritter.WriteString(ce.Incoterm.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (ce.Subdivision != null)
                                {
                                    textWritter.WriteStartAttribute("Subdivision");
                                    textWritter.WriteString(ce.Subdivision.ToString());
                                    textWritter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.Observaciones))
                                {
                                    textWritter.WriteStartAttribute("Observaciones");
                                    textWritter.WriteString(ce.Observaciones.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                // TipoCambioUSD uses the default ToString and is left out when
                                // zero. TotalUSD is always written with two fixed decimals, so
                                // 1234.567 becomes "1,234.57" and then "1234.57".
                                if (ce.TipoCambioUSD != 0)
                                {
                                    textWritter.WriteStartAttribute("TipoCambioUSD");
                                    textWritter.WriteString(ce.TipoCambioUSD.ToString().Replace(",", ""));
                                    textWritter.WriteEndAttribute();
                                }

                                textWritter.WriteStartAttribute("TotalUSD");
                                textWritter.WriteString(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());
                                textWritter.WriteEndAttribute();

                                // Export issuer: Curp is optional. Domicilio must be non-null; the
                                // address element is written when Calle differs from the empty
                                // string, and Estado, Pais and CodigoPostal are then required.
                                if (ce.Emisor != null)
                                {
                                    textWritter.WriteStartElement("cce11:Emisor");
                                    if (!string.IsNullOrEmpty(ce.Emisor.Curp))
                                    {
                                        textWritter.WriteStartAttribute("Curp");
                                        textWritter.WriteString(ce.Emisor.Curp.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (ce.Emisor.Domicilio.Calle != "")
                                    {
                                        textWritter.WriteStartElement("cce11:Domicilio");
                                        textWritter.WriteStartAttribute("Calle");
                                        textWritter.WriteString(ce.Emisor.Domicilio.Calle.Trim());
                                        textWritter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroExterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroExterior");
                                            textWritter.WriteString(ce.Emisor.Domicilio.NumeroExterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroInterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroInterior");
                                            textWritter.WriteString(ce.Emisor.Domicilio.NumeroInterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Colonia))
                                        {
                                            textWritter.WriteStartAttribute("Colonia");
                                            textWritter.WriteString(ce.Emisor.Domicilio.Colonia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Localidad))
                                        {
                                            textWritter.WriteStartAttribute("Localidad");
                                            textWritter.WriteString(ce.Emisor.Domicilio.Localidad.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Referencia))
                                        {
                                            textWritter.WriteStartAttribute("Referencia");
                                            textWritter.WriteString(ce.Emisor.Domicilio.Referencia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Municipio))
                                        {
                                            textWritter.WriteStartAttribute("Municipio");
                                            textWritter.WriteString(ce.Emisor.Domicilio.Municipio.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        textWritter.WriteStartAttribute("Estado");
                                        textWritter.WriteString(ce.Emisor.Domicilio.Estado.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("Pais");
                                        textWritter.WriteString(ce.Emisor.Domicilio.Pais.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("CodigoPostal");
                                        textWritter.WriteString(ce.Emisor.Domicilio.CodigoPostal.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                // Propietario is written when its NumRegIdTrib differs from the
                                // empty string; ResidenciaFiscal is then required.
                                if (ce.Propietario != null && ce.Propietario.PropietarioNumRegIdTrib != "")
                                {

                                    textWritter.WriteStartElement("cce11:Propietario");
                                    textWritter.WriteStartAttribute("NumRegIdTrib");
                                    textWritter.WriteString(ce.Propietario.PropietarioNumRegIdTrib.Trim());
                                    textWritter.WriteEndAttribute();
                                    textWritter.WriteStartAttribute("ResidenciaFiscal");
                                    textWritter.WriteString(ce.Propietario.ResidenciaFiscal.Trim());
                                    textWritter.WriteEndAttribute();
                                    textWritter.WriteEndElement();
                                }

                                // Receptor is written when either NumRegIdTrib or Domicilio.Calle
                                // differs from the empty string, so Domicilio must be non-null
                                // whenever Receptor is.
                                if (ce.Receptor != null && (ce.Receptor.NumRegIdTrib != "" || ce.Receptor.Domicilio.Calle != ""))
                                {
                                    textWritter.WriteStartElement("cce11:Receptor");
                                    if (!string.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                                    {
                                        textWritter.WriteStartAttribute("NumRegIdTrib");
                                        textWritter.WriteString(ce.Receptor.NumRegIdTrib.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (ce.Receptor.Domicilio.Calle != "")
                                    {
                                        textWritter.WriteStartElement("cce11:Domicilio");
                                        textWritter.WriteStartAttribute("Calle");
                                        textWritter.WriteString(ce.Receptor.Domicilio.Calle.Trim());
                                        textWritter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroExterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroExterior");
                                            textWritter.WriteString(ce.Receptor.Domicilio.NumeroExterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroInterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroInterior");
                                            textWritter.WriteString(ce.Receptor.Domicilio.NumeroInterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Colonia))
                                        {
                                            textWritter.WriteStartAttribute("Colonia");
                                            textWritter.WriteString(ce.Receptor.Domicilio.Colonia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Localidad))
                                        {
                                            textWritter.WriteStartAttribute("Localidad");
                                            textWritter.WriteString(ce.Receptor.Domicilio.Localidad.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Referencia))
                                        {
                                            textWritter.WriteStartAttribute("Referencia");
                                            textWritter.WriteString(ce.Receptor.Domicilio.Referencia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Municipio))
                                        {
                                            textWritter.WriteStartAttribute("Municipio");
                                            textWritter.WriteString(ce.Receptor.Domicilio.Municipio.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        textWritter.WriteStartAttribute("Estado");
                                        textWritter.WriteString(ce.Receptor.Domicilio.Estado.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("Pais");
                                        textWritter.WriteString(ce.Receptor.Domicilio.Pais.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("CodigoPostal");
                                        textWritter.WriteString(ce.Receptor.Domicilio.CodigoPostal.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                // Destinatario is written when any of its five checked fields
                                // differs from the empty string; its address follows the same
                                // Calle test as the issuer and receiver.
                                if (ce.Destinatario != null && (ce.Destinatario.NumRegIdTrib != "" || ce.Destinatario.Rfc != "" || ce.Destinatario.Curp != "" || ce.Destinatario.Nombre != "" || ce.Destinatario.Domicilio.Calle != ""))
                                {
                                    textWritter.WriteStartElement("cce11:Destinatario");
                                    if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                                    {
                                        textWritter.WriteStartAttribute("NumRegIdTrib");
                                        textWritter.WriteString(ce.Destinatario.NumRegIdTrib.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                                    {
                                        textWritter.WriteStartAttribute("Nombre");
                                        textWritter.WriteString(ce.Destinatario.Nombre.Trim());
                                        textWritter.WriteEndAttribute();
                                    }
                                    if (ce.Destinatario.Domicilio.Calle != "")
                                    {
                                        textWritter.WriteStartElement("cce11:Domicilio");
                                        textWritter.WriteStartAttribute("Calle");
                                        textWritter.WriteString(ce.Destinatario.Domicilio.Calle.Trim());
                                        textWritter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroExterior");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.NumeroExterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                                        {
                                            textWritter.WriteStartAttribute("NumeroInterior");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.NumeroInterior.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                                        {
                                            textWritter.WriteStartAttribute("Colonia");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.Colonia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                                        {
                                            textWritter.WriteStartAttribute("Localidad");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.Localidad.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                                        {
                                            textWritter.WriteStartAttribute("Referencia");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.Referencia.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                                        {
                                            textWritter.WriteStartAttribute("Municipio");
                                            textWritter.WriteString(ce.Destinatario.Domicilio.Municipio.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        textWritter.WriteStartAttribute("Estado");
                                        textWritter.WriteString(ce.Destinatario.Domicilio.Estado.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("Pais");
                                        textWritter.WriteString(ce.Destinatario.Domicilio.Pais.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteStartAttribute("CodigoPostal");
                                        textWritter.WriteString(ce.Destinatario.Domicilio.CodigoPostal.Trim());
                                        textWritter.WriteEndAttribute();
                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                // Goods: NoIdentificacion is required. CantidadAduana and
                                // ValorUnitarioAduana use the default ToString and are omitted
                                // when zero; ValorDolares always has two fixed decimals.
                                if (ce.Mercancias != null && ce.Mercancias.Count > 0)
                                {
                                    textWritter.WriteStartElement("cce11:Mercancias");
                                    foreach (var m in ce.Mercancias)
                                    {
                                        textWritter.WriteStartElement("cce11:Mercancia");
                                        textWritter.WriteStartAttribute("NoIdentificacion");
                                        textWritter.WriteString(m.NoIdentificacion.Trim());
                                        textWritter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(m.FraccionArancelaria))
                                        {
                                            textWritter.WriteStartAttribute("FraccionArancelaria");
                                            textWritter.WriteString(m.FraccionArancelaria.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (m.CantidadAduana != 0)
                                        {
                                            textWritter.WriteStartAttribute("CantidadAduana");
                                            textWritter.WriteString(m.CantidadAduana.ToString().Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(m.UnidadAduana))
                                        {
                                            textWritter.WriteStartAttribute("UnidadAduana");
                                            textWritter.WriteString(m.UnidadAduana.Trim());
                                            textWritter.WriteEndAttribute();
                                        }
                                        if (m.ValorUnitarioAduana != 0)
                                        {
                                            textWritter.WriteStartAttribute("ValorUnitarioAduana");
                                            textWritter.WriteString(m.ValorUnitarioAduana.ToString().Replace(",", ""));
                                            textWritter.WriteEndAttribute();
                                        }

                                        textWritter.WriteStartAttribute("ValorDolares");
                                        textWritter.WriteString(m.ValorDolares.ToString("N2").Replace(",", ""));
                                        textWritter.WriteEndAttribute();

                                        // DescripcionesEspecificas must be a non-null list. Each
                                        // item requires Marca, while Modelo, SubModelo and
                                        // NumeroSerie are optional.
                                        foreach (var de in m.DescripcionesEspecificas)
                                        {
                                            textWritter.WriteStartElement("cce11:DescripcionesEspecificas");

                                            textWritter.WriteStartAttribute("Marca");
                                            textWritter.WriteString(de.Marca.Trim());
                                            textWritter.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(de.Modelo))
                                            {
                                                textWritter.WriteStartAttribute("Modelo");
                                                textWritter.WriteString(de.Modelo.Trim());
                                                textWritter.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(de.SubModelo))
                                            {
                                                textWritter.WriteStartAttribute("SubModelo");
                                                textWritter.WriteString(de.SubModelo.Trim());
                                                textWritter.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(de.NumeroSerie))
                                            {
                                                textWritter.WriteStartAttribute("NumeroSerie");
                                                textWritter.WriteString(de.NumeroSerie.Trim());
                                                textWritter.WriteEndAttribute();
                                            }
                                            textWritter.WriteEndElement();
                                        }
                                        textWritter.WriteEndElement();
                                    }
                                    textWritter.WriteEndElement();
                                }

                                // Closes ComercioExterior after Emisor, Propietario, Receptor,
                                // Destinatario and Mercancias.
                                textWritter.WriteEndElement();
                            }
                        }
                        #endregion

                        #region INE
                        // One ine:INE per entry. Version and TipoProceso are required, TipoComite
                        // is optional, and IdContabilidad is omitted when zero.
                        if (comprobante.Complemento.INEConstruccion != null)
                        {
                            foreach (var r in comprobante.Complemento.INEConstruccion)
                            {
                                textWritter.WriteStartElement("ine:INE");

                                textWritter.WriteStartAttribute("Version");
                                textWritter.WriteString(r.Version.Trim());
                                textWritter.WriteEndAttribute();

                                textWritter.WriteStartAttribute("TipoProceso");
                                textWritter.WriteString(r.TipoProceso.Trim());
                                textWritter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(r.TipoComite))
                                {
                                    textWritter.WriteStartAttribute("TipoComite");
                                    textWritter.WriteString(r.TipoComite.Trim());
                                    textWritter.WriteEndAttribute();
                                }

                                if (r.IdContabilidad != 0)
                                {
                                    textWritter.WriteStartAttribute("IdContabilidad");
                                    textWritter.WriteString(r.IdContabilidad.ToString());
                                    textWritter.WriteEndAttribute();
                                }

                                // Entidad and each Contabilidad list must be non-null because they
                                // are iterated directly.
                                foreach (var e in r.Entidad)
                                {

                                    textWritter.WriteStartElement("ine:Entidad");
                                    textWritter.WriteStartAttribute("ClaveEntidad");
                                    textWritter.WriteString(e.ClaveEntidad.Trim());
                                    textWritter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(e.Ambito))
                                    {
                                        textWritter.WriteStartAttribute("Ambito");
                                        textWritter.WriteString(e.Ambito.Trim());
                                        textWritter.WriteEndAttribute();
                                    }

                                    foreach (var c1 in e.Contabilidad)
                                    {
                                        textWritter.WriteStartElement("ine:Contabilidad");
                                        textWritter.WriteStartAttribute("IdContabilidad");
                                        textWritter.WriteString(c1.IdContabilidad.ToString());
                                        textWritter.WriteEndAttribute();

                                        textWritter.WriteEndElement();
                                    }

                                    textWritter.WriteEndElement();
                                }

                                textWritter.WriteEndElement();
                            }
                        }
                        #endregion

                        #region Leyendas fiscales

                        // Legends need a non-empty list; version is required.
                        if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                        {
                            textWritter.WriteStartElement("leyendasFisc:LeyendasFiscales");
                            textWritter.WriteStartAttribute("version");
                            textWritter.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                            textWritter.WriteEndAttribute();
                            foreach (var l in comprobante.Complemento.LeyendasFiscales.Leyendas)
                            {
                                textWritter.WriteStartElement("leyendasFisc:Leyenda");
                                // disposicionFiscal and norma are checked for null before
                                // trimming, while textoLeyenda is trimmed first and so must be
                                // non-null.
                                if (l.disposicionFiscal != null && !string.IsNullOrEmpty(l.disposicionFiscal.Trim()))
                                {
                                    textWritter.WriteStartAttribute("disposicionFiscal");
                                    textWritter.WriteString(l.disposicionFiscal.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if (l.norma != null && !string.IsNullOrEmpty(l.norma.Trim()))
                                {
                                    textWritter.WriteStartAttribute("norma");
                                    textWritter.WriteString(l.norma.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                if(!string.IsNullOrEmpty(l.textoLeyenda.Trim()))
                                {
                                    textWritter.WriteStartAttribute("textoLeyenda");
                                    textWritter.WriteString(l.textoLeyenda.Trim());
                                    textWritter.WriteEndAttribute();
                                }
                                
                                textWritter.WriteEndElement();
                            }
                            textWritter.WriteEndElement();
                        }
                        #endregion

                        // Called with the same open writer while cfdi:Complemento is still open,
                        // so anything it writes lands after the legends and inside Complemento. It
                        // runs whenever Complemento was opened, not only when CartaPorte20 is set,
                        // and it is the only use of configuracion in this method.
                        GeneraXml_CartaPorte20(textWritter, comprobante, CantidadDecimales, configuracion);

                        // Closes cfdi:Complemento.
                        textWritter.WriteEndElement(); ;
                    }
                }

                #endregion

                // Closes the root cfdi:Comprobante; at this point every start element written
                // above has been matched.
                textWritter.WriteEndElement(); ;

                // Close flushes the buffered output into the MemoryStream and closes it; the bytes
                // are read afterwards with ToArray, which still works on a closed MemoryStream.
                textWritter.Close();
                fileResult = mstream.ToArray();
            }
            catch (Exception ex)
            {
                // Any failure, including null required fields and payment text that does not
                // parse, is rethrown to the caller, so no partial document is ever returned.
                throw ex;
            }

            // Returns the complete UTF-8 document, prolog included.
            return fileResult;
        }
    }
}
