/*
 * Turns a Comprobante object graph into the bytes of an indented UTF-8 CFDI XML document. A single
 * forward-only XmlTextWriter is built over a MemoryStream and the graph is walked top-down in this
 * order: root namespace declarations and xsi:schemaLocation (chosen by which complements are
 * present), root attributes, related CFDIs, issuer, receiver, line items, the comprobante-level
 * tax summary, then one cfdi:Complemento element holding every complement that has content.
 * CantidadDecimales sets the N format used for most money amounts. configuracion is only passed on
 * to GeneraXml_CartaPorte20, which gets the same open writer while Complemento is still open. Seal
 * and certificate values are copied in as supplied, and any exception is rethrown to the caller.
 */
using CFDLib.Entities.Cfd33;
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.XPath;
using System.Xml;

using System.Xml.Schema;
using CFDLib.Entities;
using System.Xml.Serialization;
using CFDLib.Entities.NotariosPublicosEntity;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.Nomina12;
using NominaEntity = CFDLib.Entities.Complementos.Nomina12.NominaEntity;
using PercepcionEntity = CFDLib.Entities.Complementos.Nomina12.PercepcionEntity;
using DeduccionEntity = CFDLib.Entities.Complementos.Nomina12.DeduccionEntity;
using IncapacidadEntity = CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity;
using CFDLib.Enumerations;
using DevExpress.XtraCharts;

namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Returns the finished document as a byte array. CantidadDecimales becomes the format for
        /// money amounts, so 2 gives N2, while rates, exchange rates and quantities mostly use a
        /// fixed six decimals. The seal, certificate number and certificate are only read from
        /// comprobante, so the caller must set them before this call. A null required field
        /// anywhere in the graph throws part-way through, and no bytes are returned in that case.
        /// </summary>
        public byte[] GeneraArchivoXml(Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Declared before the try so the stream contents can be read after the root is closed.
            // The writer is local to this call and is the only thing that writes to the stream.
            XmlTextWriter writer;
            // Assigned only on the success path. The catch always rethrows, so the return
            // statement never sees Arr unassigned.
            byte[] Arr;

            try
            {
                // Builds a standard numeric format from the decimal count: 2 gives "N2", so 1234.5
                // prints as 1,234.50 in a culture that groups digits with commas. The Replace(",",
                // "") calls below then give 1234.50. A count of 0 gives N0, which rounds to whole
                // numbers.
                string FormatoDecimal = string.Format("N{0}", CantidadDecimales);

                // The whole document is built in memory. The stream is read back with ToArray only
                // after the writer has been closed.
                MemoryStream m = new MemoryStream();

                // Encoding.UTF8 makes the XML declaration name UTF-8 and encodes non-ASCII names
                // and text, such as the Antigüedad and Año attributes further down. WriteString
                // escapes characters such as & and < in attribute values, so text fields need no
                // escaping before they are written.
                writer = new XmlTextWriter(m, System.Text.Encoding.UTF8);                            //genera el archivo xml
                // The XML declaration has to come before any element, so this call stays first.
                writer.WriteStartDocument();
                // Indentation only adds whitespace between elements. Attribute values are written
                // unchanged.
                writer.Formatting = System.Xml.Formatting.Indented;
                // The root stays open until the last WriteEndElement of the method, so everything
                // written in between becomes its attributes or descendants. An element cannot
                // receive attributes after its first child has been written. That is why every
                // root attribute, namespace declarations included, comes before the
                // CfdiRelacionados and Emisor elements.
                writer.WriteStartElement("cfdi:Comprobante");
                // Namespace declarations are written as ordinary attributes named xmlns:prefix.
                // Element names below are literal prefix:name strings, so each prefix used later
                // depends on one of these declarations being on the root.
                writer.WriteStartAttribute("xmlns:cfdi");
                writer.WriteString("http://www.sat.gob.mx/cfd/3");
                writer.WriteEndAttribute();
                // The xsi prefix is required by the xsi:schemaLocation attribute written after the
                // optional declarations.
                writer.WriteStartAttribute("xmlns:xsi");
                writer.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                writer.WriteEndAttribute();

                // Declares the terceros prefix only when at least one line item has a
                // PorCuentadeTerceros complement. The same scan later adds the terceros schema
                // pair, and the item loop writes terceros elements under the same condition. Find
                // returns null when no item matches, so an item list without that complement
                // leaves the prefix out.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null)
                {
                    if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null)
                    {
                        if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                        {
                            writer.WriteStartAttribute("xmlns:terceros");
                            writer.WriteString("http://www.sat.gob.mx/terceros");
                            writer.WriteEndAttribute();
                        }
                    }
                }

                // A non-null ImpuestosLocales is enough to declare implocal. The same test adds
                // its schema pair and later opens implocal:ImpuestosLocales.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    writer.WriteStartAttribute("xmlns:implocal");
                    writer.WriteString("http://www.sat.gob.mx/implocal");
                    writer.WriteEndAttribute();
                }

                // ComplementoDetallista is read from the comprobante itself, not from Complemento.
                // In this method it only affects the namespace declaration and the schema
                // location.
                if (comprobante.ComplementoDetallista != null)
                {
                    writer.WriteStartAttribute("xmlns:detallista");
                    writer.WriteString("http://www.sat.gob.mx/detallista");
                    writer.WriteEndAttribute();
                }

                // The servicioparcial prefix is declared when the list is non-null. The
                // Complemento element, however, is opened on partial services alone only when the
                // list has entries.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    writer.WriteStartAttribute("xmlns:servicioparcial");
                    writer.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    writer.WriteEndAttribute();
                }

                // Foreign trade needs a non-empty list both here and in the schema location, so an
                // empty list declares no cce11 prefix.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    writer.WriteStartAttribute("xmlns:cce11");
                    writer.WriteString("http://www.sat.gob.mx/ComercioExterior11");
                    writer.WriteEndAttribute();
                }

                // The ine prefix is declared whenever INEConstruccion is non-null, even when the
                // list is empty. Opening Complement on INE alone requires at least one entry.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    writer.WriteStartAttribute("xmlns:ine");
                    writer.WriteString("http://www.sat.gob.mx/ine");
                    writer.WriteEndAttribute();
                }

                // Fiscal legends need a non-empty Leyendas list. The same three-part test guards
                // the schema pair and the leyendasFisc element inside Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    writer.WriteStartAttribute("xmlns:leyendasFisc");
                    writer.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    writer.WriteEndAttribute();
                }

                // xsi:schemaLocation is a space-separated list of namespace and schema-file pairs.
                // Each pair is appended with a leading space, so the pairs can combine in any
                // order. With only ImpuestosLocales present, the value is the cfd/3 pair followed
                // by the implocal pair.
                string _locationSchema = " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv33.xsd";
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    // Appended under the same condition as the implocal declaration above.
                    _locationSchema += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                }

                // A detallista pair is added whenever ComplementoDetallista is set, matching its
                // prefix declaration.
                if (comprobante.ComplementoDetallista != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                }

                // The Pagos pair is added only when the payment list has entries, the same test
                // that later writes pago10:Pagos and declares pago10.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    _locationSchema += " http://www.sat.gob.mx/Pagos http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd";
                }

                // CartaPorte20 adds its pair when the object is non-null, with no content check.
                // Its elements come from GeneraXml_CartaPorte20 inside the Complemento element.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/CartaPorte20 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte20.xsd";
                }
                // Same non-empty test as the cce11 declaration, so prefix and schema pair appear
                // together.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    _locationSchema += " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd";
                }

                // Like the ine declaration, this tests INEConstruccion for null only, not for
                // entries.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                }

                // Payroll adds its pair only for a non-empty list, although the nomina12 prefix
                // below is declared whenever the list is non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null && comprobante.Complemento.NominaEntity12.Count > 0)
                {
                    _locationSchema += " http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                }

                // Notaries' data adds its pair when the object exists, with no check on its
                // contents.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }

                // The used-vehicle pair depends only on VehiculoUsado being non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }

                // Partial construction services add their pair when the list is non-null, whether
                // or not it has entries.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    _locationSchema += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
                }

                // Same item scan as the terceros declaration, so the prefix and its schema pair
                // are always emitted together.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null)
                {
                    if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null)
                    {
                        if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                        {
                            _locationSchema += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                        }
                    }
                }

                // Legends add their pair under the same non-empty test as their prefix
                // declaration.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    _locationSchema += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // The value is complete only after every optional pair has been appended, so this
                // write must stay after all the tests above.
                writer.WriteStartAttribute("xsi:schemaLocation");
                // Trim removes the leading space of the first pair. The single spaces between
                // pairs stay, since the attribute's list syntax needs them.
                writer.WriteString(_locationSchema.Trim());
                writer.WriteEndAttribute();

                // These declarations follow xsi:schemaLocation on the root. XML gives attribute
                // order no meaning, so their position only affects how the root reads. nomina12 is
                // declared whenever the payroll list is non-null, even if it is empty.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    writer.WriteStartAttribute("xmlns:nomina12");
                    writer.WriteString("http://www.sat.gob.mx/nomina12");
                    writer.WriteEndAttribute();
                }

                // Declared when NotariosPublicos is present, the same condition that writes
                // notariospublicos:NotariosPublicos inside Complemento.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    writer.WriteStartAttribute("xmlns:notariospublicos");
                    writer.WriteString("http://www.sat.gob.mx/notariospublicos");
                    writer.WriteEndAttribute();
                }

                // Declared when VehiculoUsado is present, matching the vehiculousado block further
                // down.
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    writer.WriteStartAttribute("xmlns:vehiculousado");
                    writer.WriteString("http://www.sat.gob.mx/vehiculousado");
                    writer.WriteEndAttribute();
                }

                // pago10 is declared only for a non-empty payment list, the same test used for its
                // schema pair and its element.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    writer.WriteStartAttribute("xmlns:pago10");
                    writer.WriteString("http://www.sat.gob.mx/Pagos");
                    writer.WriteEndAttribute();
                }

                // cartaporte20 is declared on non-null alone, so any element
                // GeneraXml_CartaPorte20 writes with that prefix has its declaration on the root.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte20 != null)
                {
                    writer.WriteStartAttribute("xmlns:cartaporte20");
                    writer.WriteString("http://www.sat.gob.mx/CartaPorte20");
                    writer.WriteEndAttribute();
                }

                // Version is required. A null value throws at Trim and stops the document.
                writer.WriteStartAttribute("Version");
                // Trimmed, as nearly every text value below is, so stray spaces in the entity do
                // not reach the XML.
                writer.WriteString(comprobante.Version.Trim());
                writer.WriteEndAttribute();

                // Serie and Folio are optional: each is skipped when null or empty and written
                // trimmed otherwise.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    writer.WriteStartAttribute("Serie");
                    writer.WriteString(comprobante.Serie.Trim());
                    writer.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Folio))
                {
                    writer.WriteStartAttribute("Folio");
                    // Folio is already a string, so ToString returns it unchanged before the trim.
                    writer.WriteString(comprobante.Folio.ToString().Trim());
                    writer.WriteEndAttribute();
                }

                // The "s" pattern gives year-month-day, a T, then hours, minutes and seconds, with
                // no fraction or offset, and does not depend on the culture. The Replace calls
                // leave that form as it is, since it already uses T and dashes.
                writer.WriteStartAttribute("Fecha");
                writer.WriteString(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-').Trim());
                writer.WriteEndAttribute();

                // The seal is copied as supplied and not computed here. It must be non-null, since
                // it is trimmed.
                writer.WriteStartAttribute("Sello");
                writer.WriteString(comprobante.Sello.Trim());
                writer.WriteEndAttribute();

                // FormaPago is written when MetodoPago has text and TipoDeComprobante is neither T
                // nor P, compared case-insensitively. FormaPago itself is not tested, so it must
                // be non-null whenever that condition holds, or Trim throws.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    writer.WriteStartAttribute("FormaPago");
                    writer.WriteString(comprobante.FormaPago.Trim());
                    writer.WriteEndAttribute();
                }

                // NoCertificado and Certificado are both required and trimmed. Either one being
                // null stops serialization.
                writer.WriteStartAttribute("NoCertificado");
                writer.WriteString(comprobante.NoCertificado.Trim());
                writer.WriteEndAttribute();

                writer.WriteStartAttribute("Certificado");
                writer.WriteString(comprobante.Certificado.Trim());
                writer.WriteEndAttribute();

                // IsNullOrWhiteSpace also skips a value of only spaces. The attribute is left out
                // for types T, P and N whatever its value.
                if (!string.IsNullOrWhiteSpace(comprobante.CondicionesDePago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    writer.WriteStartAttribute("CondicionesDePago");
                    writer.WriteString(comprobante.CondicionesDePago.Trim());
                    writer.WriteEndAttribute();
                }

                // The SubTotal format depends on whether a payment complement object exists. With
                // RecepcionPagos set, default ToString is used, so no fixed decimal count is
                // forced. Otherwise FormatoDecimal applies, and 100 with N2 becomes 100.00.
                writer.WriteStartAttribute("SubTotal");

                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    // Default ToString still passes through Replace(",", ""), so any comma the
                    // value's own string contains is removed too.
                    writer.WriteString(comprobante.SubTotal.ToString().Replace(",", "").Trim());
                }
                else
                {
                    // Example with N3: 1234.5 formats as 1,234.500 under comma grouping and is
                    // written as 1234.500.
                    writer.WriteString(comprobante.SubTotal.ToString(FormatoDecimal).Replace(",", "").Trim());
                }

                writer.WriteEndAttribute();

                // Descuento appears only when positive. A zero or negative discount writes no
                // attribute at all.
                if (comprobante.Descuento > 0)
                {
                    writer.WriteStartAttribute("Descuento");
                    writer.WriteString(comprobante.Descuento.ToString(FormatoDecimal).Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                }

                // Moneda is required and trimmed. Its value also decides, in the next test,
                // whether TipoCambio is written.
                writer.WriteStartAttribute("Moneda");
                writer.WriteString(comprobante.Moneda.Trim());
                writer.WriteEndAttribute();

                // TipoCambio is left out when it is not positive or when Moneda is exactly "XXX",
                // compared case-sensitively.
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    writer.WriteStartAttribute("TipoCambio");
                    // An exact 1 is written with N0 as 1, with no decimals. Any other rate keeps
                    // six decimals, so 19.5 becomes 19.500000 and 20.123456789 rounds to
                    // 20.123457.
                    writer.WriteString(comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0").Replace(",", "") : comprobante.TipoCambio.ToString("N6").Replace(",", "").Trim());
                    writer.WriteEndAttribute();
                }

                // Total follows the same two-way rule as SubTotal, switching on RecepcionPagos
                // being non-null.
                writer.WriteStartAttribute("Total");

                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    writer.WriteString(comprobante.Total.ToString().Replace(",", "").Trim());
                }
                else
                {
                    // With N2, a Total of 1160 is written as 1160.00.
                    writer.WriteString(comprobante.Total.ToString(FormatoDecimal).Replace(",", "").Trim());
                }

                writer.WriteEndAttribute();

                // TipoDeComprobante is required here. The same value is compared
                // case-insensitively with T, P and N throughout to decide which sections are
                // written.
                writer.WriteStartAttribute("TipoDeComprobante");
                writer.WriteString(comprobante.TipoDeComprobante.Trim());
                writer.WriteEndAttribute();

                // MetodoPago uses exactly the condition used for FormaPago, so both attributes
                // appear together or neither does.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    writer.WriteStartAttribute("MetodoPago");
                    writer.WriteString(comprobante.MetodoPago.Trim());
                    writer.WriteEndAttribute();
                }

                // LugarExpedicion is required and trimmed. Only the optional Confirmacion follows
                // it on the root.
                writer.WriteStartAttribute("LugarExpedicion");
                writer.WriteString(comprobante.LugarExpedicion.Trim());
                writer.WriteEndAttribute();

                // Confirmacion is the last root attribute. After it the first child element is
                // written and the root start tag is closed.
                if (!string.IsNullOrEmpty(comprobante.Confirmacion))
                {
                    writer.WriteStartAttribute("Confirmacion");
                    writer.WriteString(comprobante.Confirmacion.Trim());
                    writer.WriteEndAttribute();
                }

                // CfdiRelacionados is opened only when the list has entries, with TipoRelacion
                // taken from the container and trimmed.
                if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    writer.WriteStartElement("cfdi:CfdiRelacionados");
                    writer.WriteStartAttribute("TipoRelacion");
                    writer.WriteString(comprobante.CfdiRelacionados.TipoRelacion.Trim());
                    writer.WriteEndAttribute();
                    // Entries with an empty UUID are skipped one by one. A list made only of such
                    // entries still produces the container, with TipoRelacion and no children.
                    foreach (CfdiRelacionado d in comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        if (!string.IsNullOrEmpty(d.UUID))
                        {
                            writer.WriteStartElement("cfdi:CfdiRelacionado");
                            writer.WriteStartAttribute("UUID");
                            writer.WriteString(d.UUID.Trim());
                            writer.WriteEndAttribute();
                            writer.WriteEndElement();
                        }
                    }
                    // Closes cfdi:CfdiRelacionados. It has to close before Emisor so that Emisor
                    // becomes a sibling, not a child.
                    writer.WriteEndElement();
                }
                // Issuer element: Rfc and RegimenFiscal are written unconditionally and must be
                // non-null. Nombre is added only when it has text.
                writer.WriteStartElement("cfdi:Emisor");
                writer.WriteStartAttribute("Rfc");
                writer.WriteString(comprobante.Emisor.Rfc.Trim());
                writer.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    writer.WriteStartAttribute("Nombre");
                    writer.WriteString(comprobante.Emisor.Nombre.Trim());
                    writer.WriteEndAttribute();
                }

                writer.WriteStartAttribute("RegimenFiscal");
                writer.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                writer.WriteEndAttribute();
                // Closes cfdi:Emisor so that the receiver becomes its sibling under the root.
                writer.WriteEndElement();
                // Receiver element: Rfc and UsoCFDI are required. Nombre, ResidenciaFiscal and
                // NumRegIdTrib are each skipped when null or empty.
                writer.WriteStartElement("cfdi:Receptor");
                writer.WriteStartAttribute("Rfc");
                writer.WriteString(comprobante.Receptor.Rfc.Trim());
                writer.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Receptor.Nombre))
                {
                    writer.WriteStartAttribute("Nombre");
                    writer.WriteString(comprobante.Receptor.Nombre.Trim());
                    writer.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(comprobante.Receptor.ResidenciaFiscal))
                {
                    writer.WriteStartAttribute("ResidenciaFiscal");
                    writer.WriteString(comprobante.Receptor.ResidenciaFiscal.Trim());
                    writer.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.NumRegIdTrib))
                {
                    writer.WriteStartAttribute("NumRegIdTrib");
                    writer.WriteString(comprobante.Receptor.NumRegIdTrib.Trim());
                    writer.WriteEndAttribute();
                }

                writer.WriteStartAttribute("UsoCFDI");
                writer.WriteString(comprobante.Receptor.UsoCFDI.Trim());
                writer.WriteEndAttribute();
                // Closes cfdi:Receptor before the items are written.
                writer.WriteEndElement();
                // The Conceptos container is always written. The loop reads
                // comprobante.Conceptos.Concepto without the null checks used for the namespace
                // tests, so a comprobante reaching this point must have a non-null item list.
                writer.WriteStartElement("cfdi:Conceptos");

                foreach (Concepto c in comprobante.Conceptos.Concepto)
                {
                    // Each item writes its attributes first and its child elements after, since
                    // attributes cannot follow a child on the same element.
                    writer.WriteStartElement("cfdi:Concepto");
                    writer.WriteStartAttribute("ClaveProdServ");
                    // ClaveProdServ, ClaveUnidad and Descripcion are required and trimmed for
                    // every item.
                    writer.WriteString(c.ClaveProdServ.Trim());
                    writer.WriteEndAttribute();

                    // NoIdentificacion and Unidad are optional and skipped when null or empty.
                    if (!string.IsNullOrEmpty(c.NoIdentificacion))
                    {
                        writer.WriteStartAttribute("NoIdentificacion");
                        writer.WriteString(c.NoIdentificacion.Trim());
                        writer.WriteEndAttribute();
                    }

                    // Cantidad uses default ToString when the comprobante has a payment or a
                    // payroll complement object, and six fixed decimals otherwise.
                    writer.WriteStartAttribute("Cantidad");
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        writer.WriteString(c.Cantidad.ToString());
                    }
                    else
                    {
                        // Six decimals with commas removed, so 2 becomes 2.000000 and 1500 becomes
                        // 1500.000000.
                        writer.WriteString(c.Cantidad.ToString("N6").Replace(",", ""));
                    }
                    writer.WriteEndAttribute();

                    writer.WriteStartAttribute("ClaveUnidad");
                    writer.WriteString(c.ClaveUnidad.Trim());
                    writer.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(c.Unidad))
                    {
                        writer.WriteStartAttribute("Unidad");
                        writer.WriteString(c.Unidad.Trim());
                        writer.WriteEndAttribute();
                    }

                    writer.WriteStartAttribute("Descripcion");
                    writer.WriteString(c.Descripcion.Trim());
                    writer.WriteEndAttribute();

                    // ValorUnitario uses the same payment-or-payroll switch as Cantidad.
                    writer.WriteStartAttribute("ValorUnitario");
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        writer.WriteString(c.ValorUnitario.ToString().Replace(",", ""));
                    }
                    else
                    {
                        // Outside that case, 15.5 becomes 15.500000.
                        writer.WriteString(c.ValorUnitario.ToString("N6").Replace(",", ""));
                    }

                    writer.WriteEndAttribute();

                    // Importe switches only on RecepcionPagos, not on payroll, so a payroll
                    // comprobante still gets FormatoDecimal here.
                    writer.WriteStartAttribute("Importe");
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        writer.WriteString(c.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        // With N2, an Importe of 1500 becomes 1500.00. With N0 it would be 1500.
                        writer.WriteString(c.Importe.ToString(FormatoDecimal).Replace(",", ""));
                    }
                    writer.WriteEndAttribute();

                    // Item-level Descuento appears only when positive and uses FormatoDecimal.
                    if (c.Descuento > 0)
                    {
                        writer.WriteStartAttribute("Descuento");
                        writer.WriteString(c.Descuento.ToString(FormatoDecimal).Replace(",", ""));
                        writer.WriteEndAttribute();
                    }

                    // Item taxes are skipped entirely for type T, compared case-insensitively.
                    if ((string.Compare(comprobante.TipoDeComprobante, "T", true)) != 0)
                    {
                        // A null Impuestos on an item simply writes no tax element for that item.
                        if (c.Impuestos != null)
                        {
                            // The element is opened only if at least one of the two lists has
                            // entries. The Count reads assume that the inner Traslado or Retencion
                            // list is non-null whenever its container is.
                            if (((c.Impuestos.Traslados != null && c.Impuestos.Traslados.Traslado.Count > 0)) || ((c.Impuestos.Retenciones != null && c.Impuestos.Retenciones.Retencion.Count > 0)))
                            {
                                // Within an item's Impuestos, Traslados is written before
                                // Retenciones, each as a container with one child per tax.
                                writer.WriteStartElement("cfdi:Impuestos");

                                if (c.Impuestos.Traslados != null && c.Impuestos.Traslados.Traslado.Count > 0)
                                {
                                    writer.WriteStartElement("cfdi:Traslados");
                                    foreach (Traslado t in c.Impuestos.Traslados.Traslado)
                                    {
                                        writer.WriteStartElement("cfdi:Traslado");

                                        // Base is omitted when zero or negative.
                                        if (t.Base > 0)
                                        {
                                            writer.WriteStartAttribute("Base");
                                            // With N2, a base of 100 is written as 100.00.
                                            writer.WriteString(t.Base.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        // Impuesto and TipoFactor are always written and trimmed,
                                        // so both must be non-null.
                                        writer.WriteStartAttribute("Impuesto");
                                        writer.WriteString(t.Impuesto.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("TipoFactor");
                                        writer.WriteString(t.TipoFactor.Trim());
                                        writer.WriteEndAttribute();

                                        // TasaOCuota is skipped only when the rate is zero or
                                        // below and the factor is exactly "Exento", compared
                                        // case-sensitively. An Exento line with rate 0 gets no
                                        // TasaOCuota, while a Tasa line with rate 0 still gets
                                        // 0.000000.
                                        if (t.TasaOCuota > 0 || t.TipoFactor != "Exento")
                                        {
                                            writer.WriteStartAttribute("TasaOCuota");
                                            // N6 output here keeps any group separator, but rates
                                            // below 1000 contain none, so 0.16 is written as
                                            // 0.160000.
                                            writer.WriteString(t.TasaOCuota.ToString("N6").Trim());
                                            writer.WriteEndAttribute();
                                        }


                                        // Importe needs a positive amount or a factor of exactly
                                        // "Tasa". Tasa 0.16 on base 100 with Importe 16 gives
                                        // 16.00 under N2, while Cuota with Importe 0 gives no
                                        // attribute.
                                        if (t.Importe > 0 || t.TipoFactor == "Tasa")
                                        {
                                            // Exento never gets an Importe, here compared
                                            // case-insensitively, even if the amount is positive.
                                            if (string.Compare(t.TipoFactor, "Exento", true) != 0)
                                            {
                                                writer.WriteStartAttribute("Importe");
                                                writer.WriteString(t.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                                writer.WriteEndAttribute();
                                            }
                                        }
                                        // Closes one cfdi:Traslado. The next close ends the
                                        // Traslados container.
                                        writer.WriteEndElement();
                                    }
                                    writer.WriteEndElement();
                                }

                                // Item withholdings are written after transfers.
                                if (c.Impuestos.Retenciones != null && c.Impuestos.Retenciones.Retencion.Count > 0)
                                {
                                    writer.WriteStartElement("cfdi:Retenciones");
                                    // Every withholding writes all five attributes, Base included,
                                    // with no positive-value tests, so a zero base appears as 0.00
                                    // under N2.
                                    foreach (Retencion r in c.Impuestos.Retenciones.Retencion)
                                    {
                                        writer.WriteStartElement("cfdi:Retencion");

                                        writer.WriteStartAttribute("Base");
                                        writer.WriteString(r.Base.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Impuesto");
                                        writer.WriteString(r.Impuesto.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("TipoFactor");
                                        writer.WriteString(r.TipoFactor.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("TasaOCuota");
                                        // The rate keeps six decimals, so 0.10 becomes 0.100000.
                                        writer.WriteString(r.TasaOCuota.ToString("N6").Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Importe");
                                        writer.WriteString(r.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }
                                    // Closes cfdi:Retenciones. The next close ends the item's
                                    // cfdi:Impuestos.
                                    writer.WriteEndElement();
                                }
                                writer.WriteEndElement();
                            }
                        }
                    }

                    // Customs entries become sibling cfdi:InformacionAduanera elements directly
                    // under the item, one per entry, after the taxes.
                    if (c.InformacionAduanera != null)
                    {
                        if (c.InformacionAduanera.Count > 0)
                        {
                            foreach (InformacionAduanera iva in c.InformacionAduanera)
                            {
                                writer.WriteStartElement("cfdi:InformacionAduanera");

                                writer.WriteStartAttribute("NumeroPedimento");
                                // NumeroPedimento is written as stored, without trimming.
                                writer.WriteString(iva.NumeroPedimento);
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }
                        }
                    }

                    // CuentaPredial comes after the customs entries. Its Numero is trimmed, so it
                    // must be non-null whenever CuentaPredial is set.
                    if (c.CuentaPredial != null)
                    {
                        writer.WriteStartElement("cfdi:CuentaPredial");

                        writer.WriteStartAttribute("Numero");
                        writer.WriteString(c.CuentaPredial.Numero.Trim());
                        writer.WriteEndAttribute();

                        writer.WriteEndElement();
                    }

                    // ComplementoConcepto is written only for the third-party complement. Other
                    // contents of ComplementoConcepto are not serialized by this method.
                    if (c.ComplementoConcepto != null)
                    {
                        if (c.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            writer.WriteStartElement("cfdi:ComplementoConcepto");

                            if (c.ComplementoConcepto.PorCuentadeTerceros != null)
                            {
                                // terceros attributes use lowercase names.
                                writer.WriteStartElement("terceros:PorCuentadeTerceros");

                                // Version, RFC and Nombre are trimmed before the emptiness test,
                                // so each must be non-null. A value that is empty or only spaces
                                // is skipped.
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.Version.Trim()))
                                {
                                    writer.WriteStartAttribute("version");
                                    writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                    writer.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()))
                                {
                                    writer.WriteStartAttribute("rfc");
                                    writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()))
                                {
                                    writer.WriteStartAttribute("nombre");
                                    writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                    writer.WriteEndAttribute();
                                }
                                // The fiscal address writes each field only when it has text after
                                // trimming. As with the attributes above, every field is trimmed
                                // before the test, so each must be non-null.
                                if (c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                                {
                                    writer.WriteStartElement("terceros:InformacionFiscalTercero ");
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()))
                                    {
                                        writer.WriteStartAttribute("calle");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()))
                                    {
                                        writer.WriteStartAttribute("noExterior");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()))
                                    {
                                        writer.WriteStartAttribute("noInterior");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()))
                                    {
                                        writer.WriteStartAttribute("colonia");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()))
                                    {
                                        writer.WriteStartAttribute("localidad");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()))
                                    {
                                        writer.WriteStartAttribute("referencia");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()))
                                    {
                                        writer.WriteStartAttribute("municipio");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()))
                                    {
                                        writer.WriteStartAttribute("estado");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()))
                                    {
                                        writer.WriteStartAttribute("pais");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                        writer.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()))
                                    {
                                        writer.WriteStartAttribute("codigoPostal");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // Closes the fiscal address element. The customs data and the
                                    // parts that follow are its siblings under
                                    // PorCuentadeTerceros.
                                    writer.WriteEndElement();
                                }

                                // Third-party customs data is written as a single element. Numero
                                // and Aduana are optional, and Fecha is tested against
                                // DateTime.MinValue.
                                if (c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                                {
                                    writer.WriteStartElement("terceros:InformacionAduanera");

                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                    {
                                        writer.WriteStartAttribute("numero");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // DateTime.MinValue stands for an unset date, so a
                                    // default-initialized Fecha writes no attribute.
                                    if (c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                    {
                                        writer.WriteStartAttribute("fecha");
                                        // Written as yyyy-MM-dd with no time part.
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                    {
                                        writer.WriteStartAttribute("aduana");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Each Parte becomes its own terceros:Parte element with no
                                // wrapping container.
                                if (c.ComplementoConcepto.PorCuentadeTerceros.Parte != null && c.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                                {
                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte cte in c.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                    {
                                        writer.WriteStartElement("terceros:Parte");

                                        writer.WriteStartAttribute("cantidad");
                                        // cantidad always has six decimals, so 3 becomes 3.000000.
                                        writer.WriteString(cte.Cantidad.ToString("N6").Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(cte.Unidad))
                                        {
                                            writer.WriteStartAttribute("unidad");
                                            writer.WriteString(cte.Unidad.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(cte.NoIdentificacion))
                                        {
                                            writer.WriteStartAttribute("noIdentificacion");
                                            writer.WriteString(cte.NoIdentificacion.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(cte.Descripcion))
                                        {
                                            writer.WriteStartAttribute("descripcion");
                                            // descripcion is written without trimming, unlike the
                                            // other text attributes of the part.
                                            writer.WriteString(cte.Descripcion);
                                            writer.WriteEndAttribute();
                                        }

                                        // valorUnitario and importe appear only when positive and
                                        // use FormatoDecimal, so 0 writes nothing and 45 under N2
                                        // writes 45.00.
                                        if (cte.ValorUnitario > 0)
                                        {
                                            writer.WriteStartAttribute("valorUnitario");
                                            writer.WriteString(cte.ValorUnitario.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        if (cte.Importe > 0)
                                        {
                                            writer.WriteStartAttribute("importe");
                                            writer.WriteString(cte.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        // Customs entries nested in a Parte follow the same rules
                                        // as the third-party customs element: optional numero and
                                        // aduana, and fecha only when it is not MinValue.
                                        if (cte.InformacionAduanera != null && cte.InformacionAduanera.Count > 0)
                                        {
                                            foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera infadu in cte.InformacionAduanera)
                                            {
                                                writer.WriteStartElement("terceros:InformacionAduanera");

                                                if (!string.IsNullOrEmpty(infadu.Numero))
                                                {
                                                    writer.WriteStartAttribute("numero");
                                                    writer.WriteString(infadu.Numero.Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                if (infadu.Fecha != DateTime.MinValue)
                                                {
                                                    writer.WriteStartAttribute("fecha");
                                                    writer.WriteString(infadu.Fecha.ToString("yyyy-MM-dd"));
                                                    writer.WriteEndAttribute();
                                                }

                                                if (!string.IsNullOrEmpty(infadu.Aduana))
                                                {
                                                    writer.WriteStartAttribute("aduana");
                                                    writer.WriteString(infadu.Aduana.Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                writer.WriteEndElement();
                                            }
                                        }

                                        // Closes the terceros:Parte element for this part.
                                        writer.WriteEndElement();
                                    }
                                }

                                // CuentaPredial is written only when its Numero has text after
                                // trimming, so the inner test always passes once this block is
                                // reached.
                                if (c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                {
                                    writer.WriteStartElement("terceros:CuentaPredial");

                                    if (!string.IsNullOrEmpty(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                    {
                                        writer.WriteStartAttribute("numero");
                                        writer.WriteString(c.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }

                                // terceros:Impuestos is written whenever the object exists, even
                                // with both lists empty, which produces an empty element. Here
                                // Retenciones comes before Traslados, the opposite of the
                                // item-level cfdi:Impuestos.
                                if (c.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                                {
                                    writer.WriteStartElement("terceros:Impuestos");

                                    // The Retenciones container is written only when the list has
                                    // entries.
                                    if (c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                    {
                                        writer.WriteStartElement("terceros:Retenciones");

                                        foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion r in c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                        {
                                            writer.WriteStartElement("terceros:Retencion");

                                            writer.WriteStartAttribute("impuesto");
                                            // The withholding tax is stored as an enum value and
                                            // written by its member name through Enum.GetName. A
                                            // value with no defined member makes GetName return
                                            // null, and Trim then throws.
                                            writer.WriteString(Enum.GetName(typeof(enumImpuestoRetencion), r.Impuesto).Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("importe");
                                            // Withholding importe uses FormatoDecimal, so 12.5
                                            // under N2 becomes 12.50.
                                            writer.WriteString(r.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    // Transfers get their own container only when the list has
                                    // entries.
                                    if (c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                    {
                                        writer.WriteStartElement("terceros:Traslados");

                                        foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado r in c.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                        {
                                            writer.WriteStartElement("terceros:Traslado");

                                            writer.WriteStartAttribute("impuesto");
                                            writer.WriteString(r.Impuesto.Trim());
                                            writer.WriteEndAttribute();

                                            // tasa uses FormatoDecimal rather than six decimals,
                                            // so under N2 a rate of 0.16 prints as 0.16 and 0.165
                                            // rounds to 0.17.
                                            writer.WriteStartAttribute("tasa");
                                            writer.WriteString(r.Tasa.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("importe");
                                            writer.WriteString(r.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        writer.WriteEndElement();
                                    }
                                    // Closes terceros:Impuestos.
                                    writer.WriteEndElement();
                                }
                                // Closes terceros:PorCuentadeTerceros. The next close ends
                                // cfdi:ComplementoConcepto, and the two must stay paired with
                                // their opens.
                                writer.WriteEndElement();
                            }

                            writer.WriteEndElement();
                        }
                    }


                    // cfdi:Parte elements come last within the item, one per part, with no
                    // container.
                    if (c.Parte != null && c.Parte.Count > 0)
                    {
                        foreach (Parte p in c.Parte)
                        {
                            writer.WriteStartElement("cfdi:Parte");

                            writer.WriteStartAttribute("ClaveProdServ");
                            // ClaveProdServ is required and trimmed. NoIdentificacion and Unidad
                            // are optional.
                            writer.WriteString(p.ClaveProdServ.Trim());
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(p.NoIdentificacion))
                            {
                                writer.WriteStartAttribute("NoIdentificacion");
                                writer.WriteString(p.NoIdentificacion.Trim());
                                writer.WriteEndAttribute();
                            }

                            writer.WriteStartAttribute("Cantidad");
                            // Part quantities always get six decimals, whatever complements the
                            // comprobante carries.
                            writer.WriteString(p.Cantidad.ToString("N6").Replace(",", ""));
                            writer.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(p.Unidad))
                            {
                                writer.WriteStartAttribute("Unidad");
                                writer.WriteString(p.Unidad.Trim());
                                writer.WriteEndAttribute();
                            }

                            writer.WriteStartAttribute("Descripcion");
                            // Descripcion is written for every part without trimming.
                            writer.WriteString(p.Descripcion);
                            writer.WriteEndAttribute();

                            // ValorUnitario and Importe of a part are written only when positive,
                            // using FormatoDecimal.
                            if (p.ValorUnitario > 0)
                            {
                                writer.WriteStartAttribute("ValorUnitario");
                                writer.WriteString(p.ValorUnitario.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            if (p.Importe > 0)
                            {
                                writer.WriteStartAttribute("Importe");
                                writer.WriteString(p.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            // Part-level customs entries are children of the cfdi:Parte element,
                            // one per entry, with NumeroPedimento untrimmed.
                            if (p.InformacionAduanera != null && p.InformacionAduanera.Count > 0)
                            {
                                foreach (InformacionAduanera ia in p.InformacionAduanera)
                                {
                                    writer.WriteStartElement("cfdi:InformacionAduanera");

                                    writer.WriteStartAttribute("NumeroPedimento");
                                    writer.WriteString(ia.NumeroPedimento);
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }
                            }

                            // Closes cfdi:Parte.
                            writer.WriteEndElement();
                        }
                    }
                    // Closes cfdi:Concepto. Each item's opens and closes must balance before the
                    // next iteration starts.
                    writer.WriteEndElement();
                }

                // Closes cfdi:Conceptos, so the tax summary that may follow is a sibling under the
                // root.
                writer.WriteEndElement();

                // The comprobante-level tax summary is left out for types T, P and N, compared
                // case-insensitively.
                if ((string.Compare(comprobante.TipoDeComprobante, "T", true)) != 0 && (string.Compare(comprobante.TipoDeComprobante, "P", true)) != 0 && (string.Compare(comprobante.TipoDeComprobante, "N", true)) != 0)
                {
                    if (comprobante.Impuestos != null)
                    {
                        // Written when either list has entries. The outer test checks the inner
                        // lists for null, while the later tests read Count directly once their
                        // containers exist.
                        if (((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)) || ((comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)))
                        {
                            writer.WriteStartElement("cfdi:Impuestos");

                            // TotalImpuestosRetenidos appears only when positive.
                            if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                            {
                                writer.WriteStartAttribute("TotalImpuestosRetenidos");
                                writer.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }

                            // TotalImpuestosTrasladados appears whenever transfers exist, even
                            // when the total is zero. Its value comes from the
                            // TotalImpuestosTraslados property.
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                writer.WriteStartAttribute("TotalImpuestosTrasladados");
                                writer.WriteString(comprobante.Impuestos.TotalImpuestosTraslados.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();
                            }


                            // Summary withholdings carry only Impuesto and Importe, with no base,
                            // factor or rate. At this level Retenciones comes before Traslados.
                            if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                writer.WriteStartElement("cfdi:Retenciones");
                                foreach (Retencion r in comprobante.Impuestos.Retenciones.Retencion)
                                {
                                    writer.WriteStartElement("cfdi:Retencion");

                                    writer.WriteStartAttribute("Impuesto");
                                    writer.WriteString(r.Impuesto.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Importe");
                                    // With N2, a summary withholding of 106.67 is written as
                                    // 106.67, and 100 as 100.00.
                                    writer.WriteString(r.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                writer.WriteEndElement();
                            }

                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                writer.WriteStartElement("cfdi:Traslados");

                                // Summary transfers write no Base. Impuesto and TipoFactor are
                                // required.
                                foreach (Traslado t in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    writer.WriteStartElement("cfdi:Traslado");

                                    writer.WriteStartAttribute("Impuesto");
                                    writer.WriteString(t.Impuesto.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("TipoFactor");
                                    writer.WriteString(t.TipoFactor.Trim());
                                    writer.WriteEndAttribute();

                                    // The rate test is close to the item rule but checks for a
                                    // rate other than zero rather than above zero. An Exento
                                    // transfer with rate 0 gets no TasaOCuota.
                                    if (t.TasaOCuota != 0 || t.TipoFactor != "Exento")
                                    {
                                        writer.WriteStartAttribute("TasaOCuota");
                                        writer.WriteString(t.TasaOCuota.ToString("N6").Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // Importe is written for every factor except Exento, compared
                                    // case-insensitively, even when the amount is zero.
                                    if (String.Compare(t.TipoFactor, "Exento", true) != 0)
                                    {
                                        writer.WriteStartAttribute("Importe");
                                        writer.WriteString(t.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }
                                writer.WriteEndElement();
                            }


                            // Closes the summary cfdi:Impuestos before Complemento is considered.
                            writer.WriteEndElement();
                        }
                    }
                }
                // Everything from here is written into a single cfdi:Complemento element. A null
                // Complemento object writes nothing further before the root closes.
                if (comprobante.Complemento != null)
                {

                    // Complements kept as lists are tested for entries: payments, foreign trade,
                    // INE, partial services and legends. NominaEntity12, ImpuestosLocales,
                    // CartaPorte20, NotariosPublicos and VehiculoUsado count when merely non-null,
                    // so an empty but non-null payroll list opens Complemento with no payroll
                    // element in it.
                    if (comprobante.Complemento.NominaEntity12 != null || comprobante.Complemento.ImpuestosLocales != null || ((comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)) || comprobante.Complemento.CartaPorte20 != null || ((comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)) || ((comprobante.Complemento.INEConstruccion != null && comprobante.Complemento.INEConstruccion.Count > 0)) || comprobante.Complemento.NotariosPublicos != null || ((comprobante.Complemento.ServiciosParciales != null && comprobante.Complemento.ServiciosParciales.Count > 0)) || comprobante.Complemento.VehiculoUsado != null || ((comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)))
                    {

                        // Inside Complemento the order is local taxes, payroll, notaries, used
                        // vehicle, partial services, payments, foreign trade, INE and fiscal
                        // legends, followed by whatever GeneraXml_CartaPorte20 writes.
                        writer.WriteStartElement("cfdi:Complemento");
                        if (comprobante.Complemento.ImpuestosLocales != null)
                        {

                            writer.WriteStartElement("implocal:ImpuestosLocales");

                            // version is lowercase and trimmed, so a null Version throws.
                            writer.WriteStartAttribute("version");
                            writer.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            writer.WriteEndAttribute();

                            // The totals are nullable. Each is written only when it has a value,
                            // and always with two decimals regardless of CantidadDecimales, so 150
                            // becomes 150.00.
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.HasValue)
                            {
                                writer.WriteStartAttribute("TotaldeRetenciones");
                                writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();
                            }

                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.HasValue)
                            {
                                writer.WriteStartAttribute("TotaldeTraslados");
                                writer.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();
                            }

                            // RetencionesLocales and TrasladosLocales are read through Count with
                            // no null test, so both lists must exist even when empty.
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {

                                foreach (RetencionLocalEntity rl in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    // Each local withholding becomes its own element named
                                    // RetencionesLocales, in the plural, instead of children of a
                                    // shared container.
                                    writer.WriteStartElement("implocal:RetencionesLocales");

                                    writer.WriteStartAttribute("ImpLocRetenido");
                                    writer.WriteString(rl.ImpLocRetenido.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("TasadeRetencion");
                                    // Local rates and amounts are fixed at two decimals, so a rate
                                    // of 3 becomes 3.00 and an amount of 45.678 rounds to 45.68.
                                    writer.WriteString(rl.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(rl.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }
                            }

                            // Local transfers are written after local withholdings.
                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {

                                foreach (TrasladoLocalEntity tl in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {

                                    // As with withholdings, each local transfer is its own
                                    // TrasladosLocales element.
                                    writer.WriteStartElement("implocal:TrasladosLocales");

                                    writer.WriteStartAttribute("ImpLocTrasladado");
                                    writer.WriteString(tl.ImpLocTrasladado.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("TasadeTraslado");
                                    writer.WriteString(tl.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("Importe");
                                    writer.WriteString(tl.Importe.ToString("N2").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }
                            }

                            // Closes implocal:ImpuestosLocales.
                            writer.WriteEndElement();
                        }

                        if (comprobante.Complemento.NominaEntity12 != null)
                        {
                            // Each payroll entry becomes its own nomina12:Nomina element. A
                            // non-null empty list writes none.
                            foreach (NominaEntity n in comprobante.Complemento.NominaEntity12)
                            {
                                writer.WriteStartElement("nomina12:Nomina");

                                // Version, TipoNomina and the three dates are required. The dates
                                // are written as yyyy-MM-dd.
                                writer.WriteStartAttribute("Version");
                                writer.WriteString(n.Version.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("TipoNomina");
                                writer.WriteString(n.TipoNomina.Trim());
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("FechaPago");
                                writer.WriteString(n.FechaPago.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("FechaInicialPago");
                                writer.WriteString(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("FechaFinalPago");
                                writer.WriteString(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("NumDiasPagados");
                                // NumDiasPagados keeps three decimals, so 15 becomes 15.000 and
                                // 15.5 becomes 15.500.
                                writer.WriteString(n.NumDiasPagados.ToString("N3").Replace(",", ""));
                                writer.WriteEndAttribute();

                                // TotalPercepciones and TotalDeducciones are left out when exactly
                                // zero.
                                if (n.TotalPercepciones != 0)
                                {
                                    writer.WriteStartAttribute("TotalPercepciones");
                                    writer.WriteString(n.TotalPercepciones.ToString(FormatoDecimal).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                if (n.TotalDeducciones != 0)
                                {
                                    writer.WriteStartAttribute("TotalDeducciones");
                                    writer.WriteString(n.TotalDeducciones.ToString(FormatoDecimal).Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                // TotalOtrosPagos is considered only when other payments exist,
                                // and a nonzero total is always written.
                                if (n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                                {
                                    if (n.TotalOtrosPagos != 0)
                                    {
                                        writer.WriteStartAttribute("TotalOtrosPagos");
                                        writer.WriteString(n.TotalOtrosPagos.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }
                                    else
                                    {
                                        // A zero total is still written, as 0.00 under N2, when
                                        // the only other payment has TipoOtroPago "002". Two
                                        // entries totalling zero, or one entry of another type,
                                        // write no attribute.
                                        if (n.OtrosPagos.Count == 1 && n.OtrosPagos[0].TipoOtroPago == "002" && n.TotalOtrosPagos == 0)
                                        {
                                            writer.WriteStartAttribute("TotalOtrosPagos");
                                            writer.WriteString(n.TotalOtrosPagos.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }
                                    }
                                }


                                // Payroll issuer: Curp, RegistroPatronal and RfcPatronOrigen are
                                // each optional and written untrimmed.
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

                                    // EntidadSNCF becomes a child of the payroll issuer.
                                    // OrigenRecurso and MontoRecursoPropio are always written
                                    // inside it.
                                    if (n.Emisor.EntidadSNCF != null)
                                    {
                                        writer.WriteStartElement("nomina12:EntidadSNCF");

                                        writer.WriteStartAttribute("OrigenRecurso");
                                        writer.WriteString(n.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("MontoRecursoPropio");
                                        writer.WriteString(n.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    // Closes nomina12:Emisor so that the receiver becomes its
                                    // sibling.
                                    writer.WriteEndElement();
                                }

                                // Payroll receiver: TipoContrato, TipoRegimen, NumEmpleado,
                                // PeriodicidadPago and ClaveEntFed are always written; the other
                                // attributes are optional.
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

                                    // FechaInicioRelLaboral is skipped when it equals
                                    // DateTime.MinValue, the unset value. Otherwise it is written
                                    // as yyyy-MM-dd.
                                    if (n.Receptor.FechaInicioRelLaboral != DateTime.MinValue)
                                    {
                                        writer.WriteStartAttribute("FechaInicioRelLaboral");
                                        writer.WriteString(n.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                        writer.WriteEndAttribute();
                                    }

                                    // Antigüedad is written as a trimmed string, with no date
                                    // arithmetic in this method.
                                    if (!string.IsNullOrEmpty(n.Receptor.Antigüedad))
                                    {
                                        writer.WriteStartAttribute("Antigüedad");
                                        writer.WriteString(n.Receptor.Antigüedad.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // TipoContrato, NumEmpleado and PeriodicidadPago are written
                                    // without trimming, unlike TipoRegimen and ClaveEntFed.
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

                                    // Both salary amounts are skipped when exactly zero and
                                    // otherwise use FormatoDecimal, so 450.5 under N2 becomes
                                    // 450.50.
                                    if (n.Receptor.SalarioBaseCotApor != 0)
                                    {
                                        writer.WriteStartAttribute("SalarioBaseCotApor");
                                        writer.WriteString(n.Receptor.SalarioBaseCotApor.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Receptor.SalarioDiarioIntegrado != 0)
                                    {
                                        writer.WriteStartAttribute("SalarioDiarioIntegrado");
                                        writer.WriteString(n.Receptor.SalarioDiarioIntegrado.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteStartAttribute("ClaveEntFed");
                                    writer.WriteString(n.Receptor.ClaveEntFed.Trim());
                                    writer.WriteEndAttribute();

                                    // Each subcontracting entry becomes a child of
                                    // nomina12:Receptor. These children come after all receiver
                                    // attributes, since no attribute can follow a child.
                                    if (n.Receptor.SubContrataciones != null && n.Receptor.SubContrataciones.Count > 0)
                                    {
                                        foreach (SubContratacionEntity sc in n.Receptor.SubContrataciones)
                                        {
                                            writer.WriteStartElement("nomina12:SubContratacion");

                                            writer.WriteStartAttribute("RfcLabora");
                                            writer.WriteString(sc.RfcLabora.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("PorcentajeTiempo");
                                            // PorcentajeTiempo uses FormatoDecimal, so 100 under
                                            // N2 becomes 100.00.
                                            writer.WriteString(sc.PorcentajeTiempo.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }
                                    }

                                    // Closes nomina12:Receptor.
                                    writer.WriteEndElement();
                                }

                                // Percepciones is written only when the object exists and its
                                // inner list has entries, so the inner list must be non-null
                                // whenever the object is.
                                if (n.Percepciones != null && n.Percepciones.Percepciones.Count > 0)
                                {
                                    writer.WriteStartElement("nomina12:Percepciones");

                                    // The three category totals are skipped when zero.
                                    if (n.Percepciones.TotalSueldos != 0)
                                    {
                                        writer.WriteStartAttribute("TotalSueldos");
                                        writer.WriteString(n.Percepciones.TotalSueldos.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.TotalSeparacionIndemnizacion != 0)
                                    {
                                        writer.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                        writer.WriteString(n.Percepciones.TotalSeparacionIndemnizacion.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Percepciones.TotalJubilacionPensionRetiro != 0)
                                    {
                                        writer.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                        writer.WriteString(n.Percepciones.TotalJubilacionPensionRetiro.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    // TotalGravado and TotalExento are always written, even as
                                    // 0.00.
                                    writer.WriteStartAttribute("TotalGravado");
                                    writer.WriteString(n.Percepciones.TotalGravado.ToString(FormatoDecimal).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("TotalExento");
                                    writer.WriteString(n.Percepciones.TotalExento.ToString(FormatoDecimal).Replace(",", ""));
                                    writer.WriteEndAttribute();

                                    // Each perception writes its type, key, concept and both
                                    // amounts. Clave and Concepto are written untrimmed.
                                    foreach (PercepcionEntity p in n.Percepciones.Percepciones)
                                    {
                                        writer.WriteStartElement("nomina12:Percepcion");

                                        writer.WriteStartAttribute("TipoPercepcion");
                                        writer.WriteString(p.TipoPercepcion.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Clave");
                                        writer.WriteString(p.Clave);
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Concepto");
                                        writer.WriteString(p.Concepto);
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("ImporteGravado");
                                        writer.WriteString(p.ImporteGravado.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("ImporteExento");
                                        writer.WriteString(p.ImporteExento.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        // AccionesOTitulos is an optional child with both amounts
                                        // always written.
                                        if (p.AccionesOTitulos != null)
                                        {
                                            writer.WriteStartElement("nomina12:AccionesOTitulos");

                                            writer.WriteStartAttribute("ValorMercado");
                                            writer.WriteString(p.AccionesOTitulos.ValorMercado.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("PrecioAlOtorgarse");
                                            writer.WriteString(p.AccionesOTitulos.PrecioAlOtorgarse.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        // Each overtime entry becomes its own nomina12:HorasExtra
                                        // child of the perception.
                                        if (p.HorasExtra != null && p.HorasExtra.Count > 0)
                                        {
                                            foreach (HorasExtraEntity he in p.HorasExtra)
                                            {
                                                writer.WriteStartElement("nomina12:HorasExtra");

                                                writer.WriteStartAttribute("Dias");
                                                // Dias and HorasExtra use default ToString. Only
                                                // ImportePagado is fixed to FormatoDecimal.
                                                writer.WriteString(he.Dias.ToString());
                                                writer.WriteEndAttribute();

                                                writer.WriteStartAttribute("TipoHoras");
                                                writer.WriteString(he.TipoHoras);
                                                writer.WriteEndAttribute();

                                                writer.WriteStartAttribute("HorasExtra");
                                                writer.WriteString(he.HorasExtra.ToString());
                                                writer.WriteEndAttribute();

                                                writer.WriteStartAttribute("ImportePagado");
                                                writer.WriteString(he.ImportePagado.ToString(FormatoDecimal).Replace(",", ""));
                                                writer.WriteEndAttribute();

                                                writer.WriteEndElement();
                                            }
                                        }

                                        // Closes nomina12:Percepcion.
                                        writer.WriteEndElement();
                                    }

                                    // JubilacionPensionRetiro and SeparacionIndemnizacion come
                                    // after every Percepcion element, inside
                                    // nomina12:Percepciones.
                                    if (n.Percepciones.JubilacionPensionRetiro != null)
                                    {
                                        writer.WriteStartElement("nomina12:JubilacionPensionRetiro");

                                        // TotalUnaExhibicion, TotalParcialidad and MontoDiario are
                                        // each skipped when zero.
                                        if (n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                        {
                                            writer.WriteStartAttribute("TotalUnaExhibicion");
                                            writer.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        if (n.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                        {
                                            writer.WriteStartAttribute("TotalParcialidad");
                                            writer.WriteString(n.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        if (n.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                        {
                                            writer.WriteStartAttribute("MontoDiario");
                                            writer.WriteString(n.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        // The two income amounts are always written, even when
                                        // zero.
                                        writer.WriteStartAttribute("IngresoAcumulable");
                                        writer.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("IngresoNoAcumulable");
                                        writer.WriteString(n.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    // SeparacionIndemnizacion writes all five attributes with no
                                    // zero tests.
                                    if (n.Percepciones.SeparacionIndemnizacion != null)
                                    {
                                        writer.WriteStartElement("nomina12:SeparacionIndemnizacion");

                                        writer.WriteStartAttribute("TotalPagado");
                                        writer.WriteString(n.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("NumAñosServicio");
                                        // NumAñosServicio uses default ToString with commas
                                        // removed, not FormatoDecimal, so it keeps its own form.
                                        writer.WriteString(n.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("UltimoSueldoMensOrd");
                                        writer.WriteString(n.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("IngresoAcumulable");
                                        writer.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("IngresoNoAcumulable");
                                        writer.WriteString(n.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    // Closes nomina12:Percepciones.
                                    writer.WriteEndElement();
                                }

                                // Deducciones follows the Percepciones rule: it is written only
                                // for a non-empty inner list.
                                if (n.Deducciones != null && n.Deducciones.Deducciones.Count > 0)
                                {
                                    writer.WriteStartElement("nomina12:Deducciones");

                                    // TotalOtrasDeducciones and TotalImpuestosRetenidos are
                                    // skipped when zero.
                                    if (n.Deducciones.TotalOtrasDeducciones != 0)
                                    {
                                        writer.WriteStartAttribute("TotalOtrasDeducciones");
                                        writer.WriteString(n.Deducciones.TotalOtrasDeducciones.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    if (n.Deducciones.TotalImpuestosRetenidos != 0)
                                    {
                                        writer.WriteStartAttribute("TotalImpuestosRetenidos");
                                        writer.WriteString(n.Deducciones.TotalImpuestosRetenidos.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();
                                    }

                                    // Each deduction writes all four attributes. Importe uses
                                    // FormatoDecimal, so 250 becomes 250.00 under N2.
                                    foreach (DeduccionEntity d in n.Deducciones.Deducciones)
                                    {
                                        writer.WriteStartElement("nomina12:Deduccion");

                                        writer.WriteStartAttribute("TipoDeduccion");
                                        writer.WriteString(d.TipoDeduccion.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Clave");
                                        writer.WriteString(d.Clave);
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Concepto");
                                        writer.WriteString(d.Concepto);
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Importe");
                                        writer.WriteString(d.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // OtrosPagos is written after Deducciones and before
                                // Incapacidades.
                                if (n.OtrosPagos != null && n.OtrosPagos.Count > 0)
                                {
                                    writer.WriteStartElement("nomina12:OtrosPagos");

                                    foreach (OtroPagoEntity op in n.OtrosPagos)
                                    {
                                        // Every other payment writes type, key, concept and amount
                                        // through ToString, so each must be non-null.
                                        writer.WriteStartElement("nomina12:OtroPago");

                                        writer.WriteStartAttribute("TipoOtroPago");
                                        writer.WriteString(op.TipoOtroPago.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Clave");
                                        writer.WriteString(op.Clave.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Concepto");
                                        writer.WriteString(op.Concepto.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Importe");
                                        writer.WriteString(op.Importe.ToString(FormatoDecimal).Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        // SubsidioAlEmpleo is an optional child, with
                                        // SubsidioCausado always written when present.
                                        if (op.SubsidioAlEmpleo != null)
                                        {
                                            writer.WriteStartElement("nomina12:SubsidioAlEmpleo");

                                            writer.WriteStartAttribute("SubsidioCausado");
                                            writer.WriteString(op.SubsidioAlEmpleo.SubsidioCausado.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        // CompensacionSaldosAFavor is an optional child. Its two
                                        // amounts use FormatoDecimal.
                                        if (op.CompensacionSaldosAFavor != null)
                                        {
                                            writer.WriteStartElement("nomina12:CompensacionSaldosAFavor");

                                            writer.WriteStartAttribute("SaldoAFavor");
                                            writer.WriteString(op.CompensacionSaldosAFavor.SaldoAFavor.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("Año");
                                            // Año uses default ToString, so a year is written as
                                            // plain digits.
                                            writer.WriteString(op.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("RemanenteSalFav");
                                            writer.WriteString(op.CompensacionSaldosAFavor.RemanenteSalFav.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Incapacidades is written only for a non-empty list.
                                if (n.Incapacidades != null && n.Incapacidades.Count > 0)
                                {
                                    writer.WriteStartElement("nomina12:Incapacidades");

                                    foreach (IncapacidadEntity i in n.Incapacidades)
                                    {
                                        writer.WriteStartElement("nomina12:Incapacidad");

                                        writer.WriteStartAttribute("DiasIncapacidad");
                                        // DiasIncapacidad and TipoIncapacidad are always written.
                                        writer.WriteString(i.DiasIncapacidad.ToString().Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("TipoIncapacidad");
                                        writer.WriteString(i.TipoIncapacidad.ToString());
                                        writer.WriteEndAttribute();

                                        // ImporteMonetario is skipped when zero.
                                        if (i.ImporteMonetario != 0)
                                        {
                                            writer.WriteStartAttribute("ImporteMonetario");
                                            writer.WriteString(i.ImporteMonetario.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Closes nomina12:Nomina for this payroll entry.
                                writer.WriteEndElement();
                            }
                        }

                        // Notaries' children are written in this order: DescInmuebles,
                        // DatosOperacion, DatosNotario, DatosEnajenante, DatosAdquiriente.
                        if (comprobante.Complemento.NotariosPublicos != null)
                        {
                            NotariosPublicosEntity notarios = comprobante.Complemento.NotariosPublicos;

                            writer.WriteStartElement("notariospublicos:NotariosPublicos");

                            writer.WriteStartAttribute("Version");
                            // The notaries' Version is required and trimmed.
                            writer.WriteString(notarios.Version.Trim());
                            writer.WriteEndAttribute();

                            // DescInmuebles is opened before the list check and closed after it,
                            // so it is an empty element when there are no properties.
                            writer.WriteStartElement("notariospublicos:DescInmuebles");

                            // Each property becomes one DescInmueble child.
                            if (notarios.DescInmuebles != null && notarios.DescInmuebles.Count > 0)
                            {

                                foreach (DescInmueble d in notarios.DescInmuebles)
                                {

                                    writer.WriteStartElement("notariospublicos:DescInmueble");

                                    // Every address field of a property is optional: it is written
                                    // trimmed when it has text and skipped when null or empty.
                                    if (!string.IsNullOrEmpty(d.TipoInmueble))
                                    {
                                        writer.WriteStartAttribute("TipoInmueble");
                                        writer.WriteString(d.TipoInmueble.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Calle))
                                    {
                                        writer.WriteStartAttribute("Calle");
                                        writer.WriteString(d.Calle.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.NoExterior))
                                    {
                                        writer.WriteStartAttribute("NoExterior");
                                        writer.WriteString(d.NoExterior.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.NoInterior))
                                    {
                                        writer.WriteStartAttribute("NoInterior");
                                        writer.WriteString(d.NoInterior.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Colonia))
                                    {
                                        writer.WriteStartAttribute("Colonia");
                                        writer.WriteString(d.Colonia.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Localidad))
                                    {
                                        writer.WriteStartAttribute("Localidad");
                                        writer.WriteString(d.Localidad.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Referencia))
                                    {
                                        writer.WriteStartAttribute("Referencia");
                                        writer.WriteString(d.Referencia.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Municipio))
                                    {
                                        writer.WriteStartAttribute("Municipio");
                                        writer.WriteString(d.Municipio.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Estado))
                                    {
                                        writer.WriteStartAttribute("Estado");
                                        writer.WriteString(d.Estado.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.Pais))
                                    {
                                        writer.WriteStartAttribute("Pais");
                                        writer.WriteString(d.Pais.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(d.CodigoPostal))
                                    {
                                        writer.WriteStartAttribute("CodigoPostal");
                                        writer.WriteString(d.CodigoPostal.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }
                            }

                            // Closes notariospublicos:DescInmuebles.
                            writer.WriteEndElement();

                            // DatosOperacion is read from the DatosOeracion property and is
                            // skipped when null.
                            if (notarios.DatosOeracion != null)
                            {

                                writer.WriteStartElement("notariospublicos:DatosOperacion");

                                // Convert.ToString yields an empty or null string only for a null
                                // value, so any non-null NumInstrumentoNotarial is written.
                                if (!string.IsNullOrEmpty(Convert.ToString(notarios.DatosOeracion.NumInstrumentoNotarial)))
                                {
                                    writer.WriteStartAttribute("NumInstrumentoNotarial");
                                    writer.WriteString(Convert.ToString(notarios.DatosOeracion.NumInstrumentoNotarial));
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("FechaInstNotarial");
                                // FechaInstNotarial is always written as yyyy-MM-dd.
                                writer.WriteString(notarios.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                // MontoOperacion, Subtotal and IVA are always written with
                                // FormatoDecimal, even when zero.
                                writer.WriteStartAttribute("MontoOperacion");
                                writer.WriteString(notarios.DatosOeracion.MontoOperacion.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("Subtotal");
                                writer.WriteString(notarios.DatosOeracion.Subtotal.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("IVA");
                                writer.WriteString(notarios.DatosOeracion.IVA.ToString(FormatoDecimal).Replace(",", ""));
                                writer.WriteEndAttribute();

                                writer.WriteEndElement();
                            }


                            // DatosNotario: every attribute is optional and written untrimmed.
                            if (notarios.DatosNotario != null)
                            {
                                writer.WriteStartElement("notariospublicos:DatosNotario");

                                if (!string.IsNullOrEmpty(notarios.DatosNotario.CURP))
                                {
                                    writer.WriteStartAttribute("CURP");
                                    writer.WriteString(notarios.DatosNotario.CURP);
                                    writer.WriteEndAttribute();
                                }

                                // NumNotaria goes through Convert.ToString just as
                                // NumInstrumentoNotarial does.
                                if (!string.IsNullOrEmpty(Convert.ToString(notarios.DatosNotario.NumNotaria)))
                                {
                                    writer.WriteStartAttribute("NumNotaria");
                                    writer.WriteString(Convert.ToString(notarios.DatosNotario.NumNotaria));
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(notarios.DatosNotario.EntidadFederativa))
                                {
                                    writer.WriteStartAttribute("EntidadFederativa");
                                    writer.WriteString(notarios.DatosNotario.EntidadFederativa);
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(notarios.DatosNotario.Adscripcion))
                                {
                                    writer.WriteStartAttribute("Adscripcion");
                                    writer.WriteString(notarios.DatosNotario.Adscripcion);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }
                            if (notarios.DatosEnajenante != null)
                            {

                                // DatosEnajenante always carries CoproSocConyugalE.
                                writer.WriteStartElement("notariospublicos:DatosEnajenante");

                                writer.WriteStartAttribute("CoproSocConyugalE");
                                // Uses the supplied value when it is non-empty and falls back to
                                // "No" otherwise. DatosAdquiriente below has no such default and
                                // leaves the attribute out instead.
                                if (!string.IsNullOrEmpty(notarios.DatosEnajenante.CoproSocConyugalE))
                                {
                                    writer.WriteString(notarios.DatosEnajenante.CoproSocConyugalE);
                                }
                                else
                                {
                                    writer.WriteString("No");
                                }
                                writer.WriteEndAttribute();

                                // Single-seller data: each name and ID field is optional and
                                // written untrimmed.
                                if (notarios.DatosEnajenante.DatosUnEnajenante != null)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosUnEnajenante");

                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.Nombre))
                                    {
                                        writer.WriteStartAttribute("Nombre");
                                        writer.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.Nombre);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoPaterno");
                                        writer.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoMaterno");
                                        writer.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.RFC))
                                    {
                                        writer.WriteStartAttribute("RFC");
                                        writer.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.RFC);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.CURP))
                                    {
                                        writer.WriteStartAttribute("CURP");
                                        writer.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.CURP);
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Co-owning sellers are wrapped in a DatosEnajenantesCopSC
                                // container, one DatosEnajenanteCopSC child each.
                                if (notarios.DatosEnajenante.DatosEnajenanteCopSC != null && notarios.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");

                                    foreach (DatosEnajenanteCopSC d in notarios.DatosEnajenante.DatosEnajenanteCopSC)
                                    {
                                        writer.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");

                                        if (!string.IsNullOrEmpty(d.Nombre))
                                        {
                                            writer.WriteStartAttribute("Nombre");
                                            writer.WriteString(d.Nombre);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.ApellidoPaterno))
                                        {
                                            writer.WriteStartAttribute("ApellidoPaterno");
                                            writer.WriteString(d.ApellidoPaterno);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.ApellidoMaterno))
                                        {
                                            writer.WriteStartAttribute("ApellidoMaterno");
                                            writer.WriteString(d.ApellidoMaterno);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.RFC))
                                        {
                                            writer.WriteStartAttribute("RFC");
                                            writer.WriteString(d.RFC);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.CURP))
                                        {
                                            writer.WriteStartAttribute("CURP");
                                            writer.WriteString(d.CURP);
                                            writer.WriteEndAttribute();
                                        }

                                        // A formatted number is never empty, so Porcentaje is
                                        // written for every co-owner, with 50 as 50.00 under N2.
                                        if (!string.IsNullOrEmpty(d.Porcentaje.ToString(FormatoDecimal).Replace(",", "")))
                                        {
                                            writer.WriteStartAttribute("Porcentaje");
                                            writer.WriteString(d.Porcentaje.ToString(FormatoDecimal).Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Closes notariospublicos:DatosEnajenante.
                                writer.WriteEndElement();
                            }

                            if (notarios.DatosAdquiriente != null)
                            {

                                // DatosAdquiriente mirrors the seller block, except that
                                // CoproSocConyugalE is written only when it has text.
                                writer.WriteStartElement("notariospublicos:DatosAdquiriente");

                                if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.CoproSocConyugalE))
                                {
                                    writer.WriteStartAttribute("CoproSocConyugalE");
                                    writer.WriteString(notarios.DatosAdquiriente.CoproSocConyugalE);
                                    writer.WriteEndAttribute();
                                }

                                // Single-buyer data: each field is optional and untrimmed.
                                if (notarios.DatosAdquiriente.DatosUnAdquiriente != null)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosUnAdquiriente");

                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                    {
                                        writer.WriteStartAttribute("Nombre");
                                        writer.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoPaterno");
                                        writer.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                    {
                                        writer.WriteStartAttribute("ApellidoMaterno");
                                        writer.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                    {
                                        writer.WriteStartAttribute("RFC");
                                        writer.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                        writer.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                    {
                                        writer.WriteStartAttribute("CURP");
                                        writer.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                        writer.WriteEndAttribute();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Co-owning buyers are wrapped in DatosAdquirientesCopSC with one
                                // DatosAdquirienteCopSC child each.
                                if (notarios.DatosAdquiriente.DatosAdquirientesCopSC != null && notarios.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                                {
                                    writer.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");

                                    foreach (DatosAdquirientesCopSC d in notarios.DatosAdquiriente.DatosAdquirientesCopSC)
                                    {

                                        writer.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");

                                        if (!string.IsNullOrEmpty(d.Nombre))
                                        {
                                            writer.WriteStartAttribute("Nombre");
                                            writer.WriteString(d.Nombre);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.ApellidoPaterno))
                                        {
                                            writer.WriteStartAttribute("ApellidoPaterno");
                                            writer.WriteString(d.ApellidoPaterno);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.ApellidoMaterno))
                                        {
                                            writer.WriteStartAttribute("ApellidoMaterno");
                                            writer.WriteString(d.ApellidoMaterno);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.RFC))
                                        {
                                            writer.WriteStartAttribute("RFC");
                                            writer.WriteString(d.RFC);
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(d.CURP))
                                        {
                                            writer.WriteStartAttribute("CURP");
                                            writer.WriteString(d.CURP);
                                            writer.WriteEndAttribute();
                                        }

                                        // As with co-owning sellers, the test always passes, so
                                        // every co-owning buyer gets a Porcentaje.
                                        if (!string.IsNullOrEmpty(d.Porcentaje.ToString(FormatoDecimal).Replace(",", "")))
                                        {
                                            writer.WriteStartAttribute("Porcentaje");
                                            writer.WriteString(d.Porcentaje.ToString(FormatoDecimal).Replace(",", ""));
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

                        if (comprobante.Complemento.VehiculoUsado != null)
                        {
                            // VehiculoUsado attributes are lowercase except Version and NIV.
                            VehiculoUsadoEntity v = comprobante.Complemento.VehiculoUsado;

                            writer.WriteStartElement("vehiculousado:VehiculoUsado");

                            writer.WriteStartAttribute("Version");
                            writer.WriteString(v.Version.Trim());
                            writer.WriteEndAttribute();

                            // montoAdquisicion, montoEnajenacion and valor always use
                            // FormatoDecimal, even when zero.
                            writer.WriteStartAttribute("montoAdquisicion");
                            writer.WriteString(v.MontoAdquisicion.ToString(FormatoDecimal).Replace(",", ""));
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("montoEnajenacion");
                            writer.WriteString(v.MontoEnajenacion.ToString(FormatoDecimal).Replace(",", ""));
                            writer.WriteEndAttribute();

                            // claveVehicular, marca, tipo and modelo are written unconditionally
                            // and untrimmed.
                            writer.WriteStartAttribute("claveVehicular");
                            writer.WriteString(v.ClaveVehicular);
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("marca");
                            writer.WriteString(v.Marca);
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("tipo");
                            writer.WriteString(v.Tipo);
                            writer.WriteEndAttribute();

                            writer.WriteStartAttribute("modelo");
                            writer.WriteString(v.Modelo);
                            writer.WriteEndAttribute();

                            // numeroMotor, numeroSerie and NIV are optional.
                            if (!string.IsNullOrEmpty(v.NumeroMotor))
                            {
                                writer.WriteStartAttribute("numeroMotor");
                                writer.WriteString(v.NumeroMotor);
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(v.NumeroSerie))
                            {
                                writer.WriteStartAttribute("numeroSerie");
                                writer.WriteString(v.NumeroSerie);
                                writer.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(v.NIV))
                            {
                                writer.WriteStartAttribute("NIV");
                                writer.WriteString(v.NIV);
                                writer.WriteEndAttribute();
                            }

                            writer.WriteStartAttribute("valor");
                            writer.WriteString(v.Valor.ToString(FormatoDecimal).Replace(",", ""));
                            writer.WriteEndAttribute();

                            // The customs child appears only when AduanaNumero has text.
                            if (!string.IsNullOrEmpty(v.AduanaNumero))
                            {
                                writer.WriteStartElement("vehiculousado:InformacionAduanera");

                                writer.WriteStartAttribute("numero");
                                writer.WriteString(v.AduanaNumero);
                                writer.WriteEndAttribute();

                                writer.WriteStartAttribute("fecha");
                                // Once the customs child is written, fecha is always included as
                                // yyyy-MM-dd, even for an unset date.
                                writer.WriteString(v.AduanaFecha.ToString("yyyy-MM-dd"));
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(v.Aduana))
                                {
                                    writer.WriteStartAttribute("aduana");
                                    writer.WriteString(v.Aduana);
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes vehiculousado:VehiculoUsado.
                            writer.WriteEndElement();
                        }

                        // Each partial-services entry becomes its own
                        // servicioparcial:parcialesconstruccion element.
                        if (comprobante.Complemento.ServiciosParciales != null)
                        {
                            foreach (CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity sp in comprobante.Complemento.ServiciosParciales)
                            {
                                writer.WriteStartElement("servicioparcial:parcialesconstruccion");

                                writer.WriteStartAttribute("Version");
                                // Version and NumPerLicoAut are required and trimmed.
                                writer.WriteString(sp.Version.Trim());
                                writer.WriteEndAttribute();


                                writer.WriteStartAttribute("NumPerLicoAut");
                                writer.WriteString(sp.NumPerLicoAut.Trim());
                                writer.WriteEndAttribute();

                                // Inside this loop the list is non-null, so only the Inmueble null
                                // test decides whether the address is written.
                                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                                {
                                    if (sp.Inmueble != null)
                                    {
                                        writer.WriteStartElement("servicioparcial:Inmueble");

                                        // Calle, Municipio, Estado and CodigoPostal are required.
                                        // The exterior and interior numbers, Colonia, Localidad
                                        // and Referencia are optional.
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
                                }

                                // Closes the partial-services element for this entry.
                                writer.WriteEndElement();
                            }
                        }

                        // Payment complement: one pago10:Pagos container with a pago10:Pago child
                        // per entry.
                        if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        {
                            writer.WriteStartElement("pago10:Pagos");

                            // Every field of the payment entities is a string, so every attribute
                            // here is skipped when null or empty.
                            if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                            {
                                writer.WriteStartAttribute("Version");
                                writer.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                                writer.WriteEndAttribute();
                            }

                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                            {
                                writer.WriteStartElement("pago10:Pago");

                                if (!string.IsNullOrEmpty(pago.FechaPago))
                                {
                                    writer.WriteStartAttribute("FechaPago");
                                    writer.WriteString(pago.FechaPago.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                                {
                                    writer.WriteStartAttribute("FormaDePagoP");
                                    writer.WriteString(pago.FormaDePagoP.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.MonedaP))
                                {
                                    writer.WriteStartAttribute("MonedaP");
                                    writer.WriteString(pago.MonedaP.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.TipoCambioP))
                                {
                                    writer.WriteStartAttribute("TipoCambioP");
                                    // TipoCambioP is parsed with Convert.ToDecimal under the
                                    // current culture and written with six decimals, so "1"
                                    // becomes 1.000000. Text that does not parse throws
                                    // FormatException and ends the whole document.
                                    writer.WriteString(Convert.ToDecimal(pago.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.Monto))
                                {
                                    writer.WriteStartAttribute("Monto");
                                    // Monto is parsed the same way and written with
                                    // FormatoDecimal, so "1500.5" under N2 becomes 1500.50.
                                    writer.WriteString(Convert.ToDecimal(pago.Monto).ToString(FormatoDecimal).Replace(",", "").Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.NumOperacion))
                                {
                                    writer.WriteStartAttribute("NumOperacion");
                                    writer.WriteString(pago.NumOperacion.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                                {
                                    writer.WriteStartAttribute("RfcEmisorCtaOrd");
                                    writer.WriteString(pago.RfcEmisorCtaOrd.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                                {
                                    writer.WriteStartAttribute("NomBancoOrdExt");
                                    writer.WriteString(pago.NomBancoOrdExt.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                                {
                                    writer.WriteStartAttribute("CtaOrdenante");
                                    writer.WriteString(pago.CtaOrdenante.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                                {
                                    writer.WriteStartAttribute("RfcEmisorCtaBen");
                                    writer.WriteString(pago.RfcEmisorCtaBen.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                                {
                                    writer.WriteStartAttribute("CtaBeneficiario");
                                    writer.WriteString(pago.CtaBeneficiario.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.TipoCadPago))
                                {
                                    writer.WriteStartAttribute("TipoCadPago");
                                    writer.WriteString(pago.TipoCadPago.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.CertPago))
                                {
                                    writer.WriteStartAttribute("CertPago");
                                    writer.WriteString(pago.CertPago.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // CadPago, CertPago and SelloPago are copied as supplied.
                                if (!string.IsNullOrEmpty(pago.CadPago))
                                {
                                    writer.WriteStartAttribute("CadPago");
                                    writer.WriteString(pago.CadPago.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(pago.SelloPago))
                                {
                                    writer.WriteStartAttribute("SelloPago");
                                    writer.WriteString(pago.SelloPago.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // Related documents come before the payment's taxes, one
                                // pago10:DoctoRelacionado per entry, each using the skip-if-empty
                                // rule.
                                if (pago.Documentos != null)
                                {

                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado documentos in pago.Documentos)
                                    {

                                        writer.WriteStartElement("pago10:DoctoRelacionado");

                                        if (!string.IsNullOrEmpty(documentos.IdDocumento))
                                        {
                                            writer.WriteStartAttribute("IdDocumento");
                                            writer.WriteString(documentos.IdDocumento.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.Serie))
                                        {
                                            writer.WriteStartAttribute("Serie");
                                            writer.WriteString(documentos.Serie.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.Folio))
                                        {
                                            writer.WriteStartAttribute("Folio");
                                            writer.WriteString(documentos.Folio.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.MonedaDR))
                                        {
                                            writer.WriteStartAttribute("MonedaDR");
                                            writer.WriteString(documentos.MonedaDR.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.TipoCambioDR))
                                        {
                                            writer.WriteStartAttribute("TipoCambioDR");
                                            // TipoCambioDR is parsed again and given six decimals,
                                            // like TipoCambioP.
                                            writer.WriteString(Convert.ToDecimal(documentos.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.MetodoDePagoDR))
                                        {
                                            writer.WriteStartAttribute("MetodoDePagoDR");
                                            writer.WriteString(documentos.MetodoDePagoDR.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        // NumParcialidad is written as the supplied string, with
                                        // no parsing.
                                        if (!string.IsNullOrEmpty(documentos.NumParcialidad))
                                        {
                                            writer.WriteStartAttribute("NumParcialidad");
                                            writer.WriteString(documentos.NumParcialidad.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.ImpSaldoAnt))
                                        {
                                            writer.WriteStartAttribute("ImpSaldoAnt");
                                            // The three balance amounts are parsed and reformatted
                                            // with FormatoDecimal, so ImpSaldoAnt "1000" under N2
                                            // becomes 1000.00. Any one of them failing to parse
                                            // ends the document.
                                            writer.WriteString(Convert.ToDecimal(documentos.ImpSaldoAnt).ToString(FormatoDecimal).Replace(",", "").Trim());
                                            writer.WriteEndAttribute();
                                        }


                                        if (!string.IsNullOrEmpty(documentos.ImpPagado))
                                        {
                                            writer.WriteStartAttribute("ImpPagado");
                                            writer.WriteString(Convert.ToDecimal(documentos.ImpPagado).ToString(FormatoDecimal).Replace(",", "").Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(documentos.ImpSaldoInsoluto))
                                        {
                                            writer.WriteStartAttribute("ImpSaldoInsoluto");
                                            writer.WriteString(Convert.ToDecimal(documentos.ImpSaldoInsoluto).ToString(FormatoDecimal).Replace(",", "").Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteEndElement();
                                    }
                                }

                                // Each tax entry of a payment becomes its own pago10:Impuestos
                                // element.
                                if (pago.Impuestos != null)
                                {

                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos impuestos in pago.Impuestos)
                                    {
                                        writer.WriteStartElement("pago10:Impuestos");

                                        // The two totals are strings written as supplied, without
                                        // parsing or reformatting, unlike the amounts above.
                                        if (!string.IsNullOrEmpty(impuestos.TotalImpuestosRetenidos))
                                        {
                                            writer.WriteStartAttribute("TotalImpuestosRetenidos");
                                            writer.WriteString(impuestos.TotalImpuestosRetenidos.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(impuestos.TotalImpuestosTrasladados))
                                        {
                                            writer.WriteStartAttribute("TotalImpuestosTrasladados");
                                            writer.WriteString(impuestos.TotalImpuestosTrasladados.Trim());
                                            writer.WriteEndAttribute();
                                        }


                                        // Payment withholdings are written before payment
                                        // transfers, each list in its own container.
                                        if (impuestos.Retenciones != null && impuestos.Retenciones.Count > 0)
                                        {

                                            writer.WriteStartElement("pago10:Retenciones");

                                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retenciones in impuestos.Retenciones)
                                            {
                                                writer.WriteStartElement("pago10:Retencion");

                                                if (!string.IsNullOrEmpty(retenciones.Impuesto))
                                                {
                                                    writer.WriteStartAttribute("Impuesto");
                                                    writer.WriteString(retenciones.Impuesto.Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                // Withholding Importe is written only when positive.
                                                if (retenciones.Importe > 0)
                                                {
                                                    writer.WriteStartAttribute("Importe");
                                                    writer.WriteString(retenciones.Importe.ToString(FormatoDecimal).Replace(",", "").Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                writer.WriteEndElement();
                                            }
                                            writer.WriteEndElement();
                                        }

                                        if (impuestos.Traslados != null && impuestos.Traslados.Count > 0)
                                        {
                                            writer.WriteStartElement("pago10:Traslados");

                                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslados in impuestos.Traslados)
                                            {

                                                writer.WriteStartElement("pago10:Traslado");

                                                if (!string.IsNullOrEmpty(traslados.Impuesto))
                                                {
                                                    writer.WriteStartAttribute("Impuesto");
                                                    writer.WriteString(traslados.Impuesto.Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                if (!string.IsNullOrEmpty(traslados.TipoFactor))
                                                {
                                                    writer.WriteStartAttribute("TipoFactor");
                                                    writer.WriteString(traslados.TipoFactor.Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                // TasaOCuota and Importe of a payment transfer
                                                // appear only when positive, so a zero rate writes
                                                // no attribute instead of 0.000000.
                                                if (traslados.TasaOCuota > 0)
                                                {
                                                    writer.WriteStartAttribute("TasaOCuota");
                                                    writer.WriteString(traslados.TasaOCuota.ToString("N6").Replace(",", "").Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                if (traslados.Importe > 0)
                                                {
                                                    writer.WriteStartAttribute("Importe");
                                                    writer.WriteString(traslados.Importe.ToString(FormatoDecimal).Replace(",", "").Trim());
                                                    writer.WriteEndAttribute();
                                                }

                                                writer.WriteEndElement();
                                            }

                                            writer.WriteEndElement();
                                        }


                                        // Closes pago10:Impuestos for this tax entry.
                                        writer.WriteEndElement();
                                    }
                                }



                                // Closes pago10:Pago. The next close ends pago10:Pagos.
                                writer.WriteEndElement();
                            }
                            writer.WriteEndElement();
                        }


                        // Each foreign-trade entry becomes its own cce11:ComercioExterior element.
                        if (comprobante.Complemento.ComercioExterior != null)
                        {
                            foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity ce in comprobante.Complemento.ComercioExterior)
                            {
                                writer.WriteStartElement("cce11:ComercioExterior");

                                writer.WriteStartAttribute("Version");
                                // Version and TipoOperacion are required. The other text
                                // attributes are skipped when empty.
                                writer.WriteString(ce.Version.Trim());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ce.MotivoTraslado))
                                {
                                    writer.WriteStartAttribute("MotivoTraslado");
                                    writer.WriteString(ce.MotivoTraslado.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("TipoOperacion");
                                writer.WriteString(ce.TipoOperacion.Trim());
                                writer.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                                {
                                    writer.WriteStartAttribute("ClaveDePedimento");
                                    writer.WriteString(ce.ClaveDePedimento.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // CertificadoOrigen and Subdivision are tested only against null
                                // and written with ToString, so any non-null value, zero included,
                                // is emitted.
                                if (ce.CertificadoOrigen != null)
                                {
                                    writer.WriteStartAttribute("CertificadoOrigen");
                                    writer.WriteString(ce.CertificadoOrigen.ToString());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                                {
                                    writer.WriteStartAttribute("NumCertificadoOrigen");
                                    writer.WriteString(ce.NumCertificadoOrigen.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                                {
                                    writer.WriteStartAttribute("NumeroExportadorConfiable");
                                    writer.WriteString(ce.NumeroExportadorConfiable.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.Incoterm))
                                {
                                    writer.WriteStartAttribute("Incoterm");
                                    writer.WriteString(ce.Incoterm.Trim());
                                    writer.WriteEndAttribute();
                                }

                                if (ce.Subdivision != null)
                                {
                                    writer.WriteStartAttribute("Subdivision");
                                    writer.WriteString(ce.Subdivision.ToString());
                                    writer.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.Observaciones))
                                {
                                    writer.WriteStartAttribute("Observaciones");
                                    writer.WriteString(ce.Observaciones.Trim());
                                    writer.WriteEndAttribute();
                                }

                                // TipoCambioUSD is skipped at zero and otherwise written with
                                // default ToString.
                                if (ce.TipoCambioUSD != 0)
                                {
                                    writer.WriteStartAttribute("TipoCambioUSD");
                                    writer.WriteString(ce.TipoCambioUSD.ToString().Replace(",", ""));
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteStartAttribute("TotalUSD");
                                // TotalUSD is always written with two decimals, so 1234.5 becomes
                                // 1234.50.
                                writer.WriteString(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());
                                writer.WriteEndAttribute();

                                // The foreign-trade issuer element is written when Emisor exists.
                                // Curp is optional.
                                if (ce.Emisor != null)
                                {
                                    writer.WriteStartElement("cce11:Emisor");

                                    if (!string.IsNullOrEmpty(ce.Emisor.Curp))
                                    {
                                        writer.WriteStartAttribute("Curp");
                                        writer.WriteString(ce.Emisor.Curp.Trim());
                                        writer.WriteEndAttribute();
                                    }

                                    // The address is opened when Calle is not the empty string.
                                    // Estado, Pais and CodigoPostal are then required and trimmed,
                                    // and Domicilio must be non-null whenever Emisor is.
                                    if (ce.Emisor.Domicilio.Calle != "")
                                    {
                                        writer.WriteStartElement("cce11:Domicilio");

                                        writer.WriteStartAttribute("Calle");
                                        writer.WriteString(ce.Emisor.Domicilio.Calle.Trim());
                                        writer.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroExterior))
                                        {
                                            writer.WriteStartAttribute("NumeroExterior");
                                            writer.WriteString(ce.Emisor.Domicilio.NumeroExterior.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroInterior))
                                        {
                                            writer.WriteStartAttribute("NumeroInterior");
                                            writer.WriteString(ce.Emisor.Domicilio.NumeroInterior.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Colonia))
                                        {
                                            writer.WriteStartAttribute("Colonia");
                                            writer.WriteString(ce.Emisor.Domicilio.Colonia.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Localidad))
                                        {
                                            writer.WriteStartAttribute("Localidad");
                                            writer.WriteString(ce.Emisor.Domicilio.Localidad.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Referencia))
                                        {
                                            writer.WriteStartAttribute("Referencia");
                                            writer.WriteString(ce.Emisor.Domicilio.Referencia.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Municipio))
                                        {
                                            writer.WriteStartAttribute("Municipio");
                                            writer.WriteString(ce.Emisor.Domicilio.Municipio.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteStartAttribute("Estado");
                                        writer.WriteString(ce.Emisor.Domicilio.Estado.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("Pais");
                                        writer.WriteString(ce.Emisor.Domicilio.Pais.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteStartAttribute("CodigoPostal");
                                        writer.WriteString(ce.Emisor.Domicilio.CodigoPostal.Trim());
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    // Closes cce11:Emisor.
                                    writer.WriteEndElement();
                                }

                                // Propietario is written when present and its NumRegIdTrib is not
                                // the empty string. Both attributes are then required.
                                if (ce.Propietario != null && ce.Propietario.PropietarioNumRegIdTrib != "")
                                {
                                    writer.WriteStartElement("cce11:Propietario");

                                    writer.WriteStartAttribute("NumRegIdTrib");
                                    writer.WriteString(ce.Propietario.PropietarioNumRegIdTrib.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteStartAttribute("ResidenciaFiscal");
                                    writer.WriteString(ce.Propietario.ResidenciaFiscal.Trim());
                                    writer.WriteEndAttribute();

                                    writer.WriteEndElement();
                                }

                                if (ce.Receptor != null)
                                {
                                    // The receiver element appears when NumRegIdTrib or the
                                    // address street is not the empty string. This test reads
                                    // Domicilio, so it must exist.
                                    if (ce.Receptor.NumRegIdTrib != "" || ce.Receptor.Domicilio.Calle != "")
                                    {
                                        writer.WriteStartElement("cce11:Receptor");

                                        if (!string.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                                        {
                                            writer.WriteStartAttribute("NumRegIdTrib");
                                            writer.WriteString(ce.Receptor.NumRegIdTrib.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        // The receiver address follows the issuer address rules:
                                        // required Estado, Pais and CodigoPostal, with optional
                                        // numbers and locality fields.
                                        if (ce.Receptor.Domicilio.Calle != "")
                                        {
                                            writer.WriteStartElement("cce11:Domicilio");

                                            writer.WriteStartAttribute("Calle");
                                            writer.WriteString(ce.Receptor.Domicilio.Calle.Trim());
                                            writer.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroExterior))
                                            {
                                                writer.WriteStartAttribute("NumeroExterior");
                                                writer.WriteString(ce.Receptor.Domicilio.NumeroExterior.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroInterior))
                                            {
                                                writer.WriteStartAttribute("NumeroInterior");
                                                writer.WriteString(ce.Receptor.Domicilio.NumeroInterior.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Colonia))
                                            {
                                                writer.WriteStartAttribute("Colonia");
                                                writer.WriteString(ce.Receptor.Domicilio.Colonia.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Localidad))
                                            {
                                                writer.WriteStartAttribute("Localidad");
                                                writer.WriteString(ce.Receptor.Domicilio.Localidad.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Referencia))
                                            {
                                                writer.WriteStartAttribute("Referencia");
                                                writer.WriteString(ce.Receptor.Domicilio.Referencia.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Municipio))
                                            {
                                                writer.WriteStartAttribute("Municipio");
                                                writer.WriteString(ce.Receptor.Domicilio.Municipio.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            writer.WriteStartAttribute("Estado");
                                            writer.WriteString(ce.Receptor.Domicilio.Estado.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("Pais");
                                            writer.WriteString(ce.Receptor.Domicilio.Pais.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("CodigoPostal");
                                            writer.WriteString(ce.Receptor.Domicilio.CodigoPostal.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        // Closes cce11:Receptor.
                                        writer.WriteEndElement();
                                    }
                                }

                                if (ce.Destinatario != null)
                                {
                                    // Destinatario appears if any of five fields differs from the
                                    // empty string. Rfc and Curp only count toward that test; the
                                    // attributes written are NumRegIdTrib and Nombre, plus the
                                    // address when Calle is set.
                                    if (ce.Destinatario.NumRegIdTrib != "" || ce.Destinatario.Rfc != "" || ce.Destinatario.Curp != "" || ce.Destinatario.Nombre != "" || ce.Destinatario.Domicilio.Calle != "")
                                    {
                                        writer.WriteStartElement("cce11:Destinatario");

                                        if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                                        {
                                            writer.WriteStartAttribute("NumRegIdTrib");
                                            writer.WriteString(ce.Destinatario.NumRegIdTrib.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                                        {
                                            writer.WriteStartAttribute("Nombre");
                                            writer.WriteString(ce.Destinatario.Nombre.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (ce.Destinatario.Domicilio.Calle != "")
                                        {
                                            writer.WriteStartElement("cce11:Domicilio");

                                            writer.WriteStartAttribute("Calle");
                                            writer.WriteString(ce.Destinatario.Domicilio.Calle.Trim());
                                            writer.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                                            {
                                                writer.WriteStartAttribute("NumeroExterior");
                                                writer.WriteString(ce.Destinatario.Domicilio.NumeroExterior.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                                            {
                                                writer.WriteStartAttribute("NumeroInterior");
                                                writer.WriteString(ce.Destinatario.Domicilio.NumeroInterior.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                                            {
                                                writer.WriteStartAttribute("Colonia");
                                                writer.WriteString(ce.Destinatario.Domicilio.Colonia.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                                            {
                                                writer.WriteStartAttribute("Localidad");
                                                writer.WriteString(ce.Destinatario.Domicilio.Localidad.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                                            {
                                                writer.WriteStartAttribute("Referencia");
                                                writer.WriteString(ce.Destinatario.Domicilio.Referencia.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                                            {
                                                writer.WriteStartAttribute("Municipio");
                                                writer.WriteString(ce.Destinatario.Domicilio.Municipio.Trim());
                                                writer.WriteEndAttribute();
                                            }

                                            writer.WriteStartAttribute("Estado");
                                            writer.WriteString(ce.Destinatario.Domicilio.Estado.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("Pais");
                                            writer.WriteString(ce.Destinatario.Domicilio.Pais.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteStartAttribute("CodigoPostal");
                                            writer.WriteString(ce.Destinatario.Domicilio.CodigoPostal.Trim());
                                            writer.WriteEndAttribute();

                                            writer.WriteEndElement();
                                        }

                                        // Closes cce11:Destinatario.
                                        writer.WriteEndElement();
                                    }
                                }

                                // Goods are wrapped in cce11:Mercancias, one cce11:Mercancia per
                                // entry.
                                if (ce.Mercancias != null && ce.Mercancias.Count > 0)
                                {
                                    writer.WriteStartElement("cce11:Mercancias");

                                    foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia merc in ce.Mercancias)
                                    {
                                        writer.WriteStartElement("cce11:Mercancia");

                                        // NoIdentificacion is required and trimmed for each good.
                                        writer.WriteStartAttribute("NoIdentificacion");
                                        writer.WriteString(merc.NoIdentificacion.Trim());
                                        writer.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(merc.FraccionArancelaria))
                                        {
                                            writer.WriteStartAttribute("FraccionArancelaria");
                                            writer.WriteString(merc.FraccionArancelaria.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        // CantidadAduana and ValorUnitarioAduana are skipped at
                                        // zero and otherwise written with default ToString.
                                        if (merc.CantidadAduana != 0)
                                        {
                                            writer.WriteStartAttribute("CantidadAduana");
                                            writer.WriteString(merc.CantidadAduana.ToString().Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(merc.UnidadAduana))
                                        {
                                            writer.WriteStartAttribute("UnidadAduana");
                                            writer.WriteString(merc.UnidadAduana.Trim());
                                            writer.WriteEndAttribute();
                                        }

                                        if (merc.ValorUnitarioAduana != 0)
                                        {
                                            writer.WriteStartAttribute("ValorUnitarioAduana");
                                            writer.WriteString(merc.ValorUnitarioAduana.ToString().Replace(",", ""));
                                            writer.WriteEndAttribute();
                                        }

                                        writer.WriteStartAttribute("ValorDolares");
                                        // ValorDolares is always written with two decimals, so
                                        // 99.999 rounds to 100.00.
                                        writer.WriteString(merc.ValorDolares.ToString("N2").Replace(",", ""));
                                        writer.WriteEndAttribute();

                                        // DescripcionesEspecificas is iterated without a null
                                        // test, so it must be an empty list rather than null when
                                        // a good has none.
                                        foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica des in merc.DescripcionesEspecificas)
                                        {

                                            writer.WriteStartElement("cce11:DescripcionesEspecificas");

                                            // Marca is required. Modelo, SubModelo and NumeroSerie
                                            // are optional.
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

                                        // Closes cce11:Mercancia.
                                        writer.WriteEndElement();
                                    }


                                    writer.WriteEndElement();
                                }

                                // Closes cce11:ComercioExterior for this entry.
                                writer.WriteEndElement();
                            }
                        }

                        // Each INE entry becomes its own ine:INE element.
                        if (comprobante.Complemento.INEConstruccion != null)
                        {
                            foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity ine in comprobante.Complemento.INEConstruccion)
                            {
                                writer.WriteStartElement("ine:INE");

                                writer.WriteStartAttribute("Version");
                                // Version and TipoProceso are required. TipoComite is optional.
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

                                // IdContabilidad is skipped when it is 0.
                                if (ine.IdContabilidad != 0)
                                {
                                    writer.WriteStartAttribute("IdContabilidad");
                                    writer.WriteString(ine.IdContabilidad.ToString());
                                    writer.WriteEndAttribute();
                                }

                                // Entidad and each entity's Contabilidad list are iterated
                                // directly, so both must be non-null.
                                foreach (CFDLib.Entities.INEConstruccion.CLS_Entidad en in ine.Entidad)
                                {

                                    writer.WriteStartElement("ine:Entidad");

                                    // ClaveEntidad is required. Ambito is optional.
                                    writer.WriteStartAttribute("ClaveEntidad");
                                    writer.WriteString(en.ClaveEntidad.Trim());
                                    writer.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(en.Ambito))
                                    {
                                        writer.WriteStartAttribute("Ambito");
                                        writer.WriteString(en.Ambito.Trim());
                                        writer.WriteEndAttribute();
                                    }


                                    foreach (CFDLib.Entities.INEConstruccion.CLS_Contabilidad con in en.Contabilidad)
                                    {

                                        writer.WriteStartElement("ine:Contabilidad");

                                        // IdContabilidad inside Contabilidad is always written,
                                        // even when 0.
                                        writer.WriteStartAttribute("IdContabilidad");
                                        writer.WriteString(con.IdContabilidad.ToString());
                                        writer.WriteEndAttribute();

                                        writer.WriteEndElement();
                                    }

                                    writer.WriteEndElement();
                                }

                                // Closes ine:INE.
                                writer.WriteEndElement();
                            }
                        }

                        // The legends element writes a lowercase version attribute and one Leyenda
                        // per entry.
                        if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                        {
                            writer.WriteStartElement("leyendasFisc:LeyendasFiscales");

                            writer.WriteStartAttribute("version");
                            writer.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                            writer.WriteEndAttribute();

                            foreach (CLS_Leyenda ley in comprobante.Complemento.LeyendasFiscales.Leyendas)
                            {
                                writer.WriteStartElement("leyendasFisc:Leyenda");

                                // disposicionFiscal and norma are checked for null before
                                // trimming.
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

                                // textoLeyenda is trimmed before the test, so it must be non-null.
                                if (!string.IsNullOrEmpty(ley.textoLeyenda.Trim()))
                                {
                                    writer.WriteStartAttribute("textoLeyenda");
                                    writer.WriteString(ley.textoLeyenda.Trim());
                                    writer.WriteEndAttribute();
                                }

                                writer.WriteEndElement();
                            }

                            // Closes leyendasFisc:LeyendasFiscales.
                            writer.WriteEndElement();
                        }
                        // Called with the same writer while cfdi:Complemento is still open, so
                        // anything it writes lands inside Complemento after the other complements.
                        // The call runs whenever this block is reached, whether or not
                        // CartaPorte20 is set.
                        GeneraXml_CartaPorte20(writer, comprobante, CantidadDecimales, configuracion);
                        // Closes cfdi:Complemento. It must come after the CartaPorte20 call.
                        writer.WriteEndElement();
                    }
                }

                // Closes the root cfdi:Comprobante, which has been open since the start.
                writer.WriteEndElement();
                // Close flushes the buffered output and closes the MemoryStream.
                // MemoryStream.ToArray still returns the contents of a closed stream, so the read
                // can come after it.
                writer.Close();
                // Copies every byte written, the UTF-8 byte-order mark included.
                Arr = m.ToArray();
            }
            catch (Exception e)
            {
                // Any failure is passed to the caller, such as a required field being null or a
                // payment amount that does not parse. Rethrowing with throw e makes the
                // exception's stack trace start at this line.
                throw e;
            }

            // Reached only on success, with Arr holding the complete document.
            return Arr;
        }
    }
}
