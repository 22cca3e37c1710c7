/*
 * Builds a CFDI version 4 XML document from a Comprobante entity tree and returns it as indented
 * UTF-8 bytes. One XmlTextWriter over a MemoryStream is driven top-down in a single pass, in this
 * order: root namespace and schemaLocation attributes chosen by which complements hold data,
 * comprobante attributes, InformacionGlobal, CfdiRelacionados, Emisor, Receptor, Conceptos,
 * comprobante-level Impuestos, then one cfdi:Complemento holding every complement present.
 * Optional nodes are dropped when their source is null, empty or zero. Amounts use "N" patterns
 * sized by ConfiguracionEntity, with commas stripped afterwards.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Text;

using Org.BouncyCastle.Asn1.X9;
using Org.BouncyCastle.Asn1.Sec;
using Org.BouncyCastle.Asn1.Nist;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Pkcs;

using Ionic.Zip;
using CFDLib.Entities;
using CFDLib.Entities.Complementos;

using CFDLib.Entities.Servicios_parciales_construccion;
using CFDLib.Entities.Complementos.Nomina12;
using NominaEntity = CFDLib.Entities.Complementos.Nomina12.NominaEntity;
using PercepcionEntity = CFDLib.Entities.Complementos.Nomina12.PercepcionEntity;
using DeduccionEntity = CFDLib.Entities.Complementos.Nomina12.DeduccionEntity;
using IncapacidadEntity = CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity;
using CFDLib.Entities.Cfd40;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.INEConstruccion;


namespace CFDLib
{
    public partial class CFD40
    {

        #region Método para Generar XML
        /// <summary>
        /// Método para Generar el archivo XML
        /// </summary>
        public Byte[] GeneraArchivoXml(CFDLib.Entities.Cfd40.Comprobante comprobante, ConfiguracionEntity configuracion)
        {
            // The one writer every section appends to. Output is forward-only: nothing is buffered
            // per subtree and nothing written can be revisited, so each start call must be matched
            // by its end call inside the same if or foreach block. The nesting of the XML
            // therefore mirrors the nesting of the C# blocks.
            XmlTextWriter xmlWriter;
            // buffer is declared outside the try so the final return can read it. The compiler
            // accepts the return because the catch always rethrows, so execution only reaches the
            // return after ToArray has assigned buffer.
            byte[] buffer;
            try
            {
                // Receives the encoded bytes while the writer runs. Its contents are copied out
                // only after the writer is closed at the very end.
                MemoryStream memoryStream;
                //Dos decimales del comprobante
                string formatoDosDecimalesComprobante = string.Format("N{0}", configuracion.CantidadDecimalesPorMoneda);

                // formatoDosDecimalesComprobante, built just above, is "N" plus
                // CantidadDecimalesPorMoneda. With a count of 2 it is "N2", so 1500.5m formats as
                // "1,500.50" under a culture that groups thousands with commas and uses a point
                // for decimals, and the Replace(",", "") calls below turn it into "1500.50". This
                // format is used only for comprobante-level amounts, not for concepts or
                // complements.
                memoryStream = new MemoryStream();
                // Encoding.UTF8 sets both the byte encoding of the stream and the encoding named
                // in the XML declaration that WriteStartDocument emits next.
                xmlWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
                xmlWriter.WriteStartDocument();
                // Indentation only adds whitespace between elements. It is set before the first
                // element, so the whole tree is indented and attribute values are left unchanged.
                xmlWriter.Formatting = Formatting.Indented;

                // Prefixes are part of the literal element names throughout this method, and the
                // matching xmlns declarations are written by hand as plain attributes on this
                // root. Any prefix used further down therefore needs a declaration here under a
                // condition at least as broad as the one that writes its elements.
                xmlWriter.WriteStartElement("cfdi:Comprobante"); //empieza cfdi:Comprobante

                // The cfdi and xsi declarations are unconditional because the root element and the
                // xsi:schemaLocation attribute always use them.
                xmlWriter.WriteStartAttribute("xmlns:cfdi");
                xmlWriter.WriteString("http://www.sat.gob.mx/cfd/4");
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("xmlns:xsi");
                xmlWriter.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                xmlWriter.WriteEndAttribute();

                // The terceros prefix is declared only when some concept has a ComplementoConcepto
                // with PorCuentadeTerceros. List.Find returns the first matching concept or null,
                // so a null result means no concept needs the prefix. The same test is repeated
                // further down for the schemaLocation pair.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null)
                {
                    if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null)
                    {
                        if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                        {
                            xmlWriter.WriteStartAttribute("xmlns:terceros");
                            xmlWriter.WriteString("http://www.sat.gob.mx/terceros");
                            xmlWriter.WriteEndAttribute();
                        }
                    }
                }

                // implocal is declared whenever ImpuestosLocales is non-null. This is the same
                // condition that later opens the implocal:ImpuestosLocales element.
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        xmlWriter.WriteStartAttribute("xmlns:implocal");
                        xmlWriter.WriteString("http://www.sat.gob.mx/implocal");
                        xmlWriter.WriteEndAttribute();
                    }
                }

                // ComplementoDetallista is read from the comprobante itself rather than from
                // Complemento. Here it only adds a namespace and a schema pair to the root.
                if (comprobante.ComplementoDetallista != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:detallista");
                    xmlWriter.WriteString("http://www.sat.gob.mx/detallista");
                    xmlWriter.WriteEndAttribute();
                }

                // servicioparcial is declared when the ServiciosParciales list is non-null. The
                // complement section further down loops over the same list.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:servicioparcial");
                    xmlWriter.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    xmlWriter.WriteEndAttribute();
                }

                //Registrar complementos
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    // cce20 is declared only when the ComercioExterior list has entries. An empty
                    // list adds neither this namespace nor the schema pair below.
                    xmlWriter.WriteStartAttribute("xmlns:cce20");
                    xmlWriter.WriteString("http://www.sat.gob.mx/ComercioExterior20");
                    xmlWriter.WriteEndAttribute();
                }
                // ine is declared whenever INEConstruccion is non-null, whatever its length.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:ine");
                    xmlWriter.WriteString("http://www.sat.gob.mx/ine");
                    xmlWriter.WriteEndAttribute();
                }
                // leyendasFisc needs the full four-part guard: Complemento, LeyendasFiscales and
                // Leyendas non-null, and at least one leyenda. The same guard is repeated for the
                // schema pair and for the element itself.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    xmlWriter.WriteStartAttribute("xmlns:leyendasFisc");
                    xmlWriter.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    xmlWriter.WriteEndAttribute();
                }

                //Definir archivos de esquema
                string sAtributoEsquema = " http://www.sat.gob.mx/cfd/4 http://www.sat.gob.mx/sitio_internet/cfd/4/cfdv40.xsd";
                // sAtributoEsquema collects namespace-URI and XSD-location pairs, each appended
                // with a leading space, starting from the cfd/4 pair set just above. For a
                // comprobante whose only complement is local taxes, it ends as four
                // space-separated tokens: cfd/4 URI, cfdv40.xsd, implocal URI, implocal.xsd. The
                // Trim before writing removes the single leading space.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                }
                if (comprobante.ComplementoDetallista != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                }
                // The Pagos20 pair is added only when Pagos has entries. That matches the guard on
                // the pago20 declaration and on the pago20:Pagos element.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/Pagos20 http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos20.xsd";
                }
                // CartaPorte31 adds a schema pair and a prefix here. The nodes themselves come
                // from GeneraXml_CartaPorte31 near the end of the complement section.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte31 != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/CartaPorte31 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte31.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/ComercioExterior20 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior20/ComercioExterior20.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                }
                // The nomina12 schema pair needs a non-empty list, while the nomina12 prefix
                // further down needs only a non-null one.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null && comprobante.Complemento.NominaEntity12.Count > 0)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
                }
                // The terceros schema pair uses the same two Find tests as the terceros namespace
                // declaration above.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null)
                {
                    if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null) != null)
                    {
                        if (comprobante.Conceptos.Concepto.Find(x => x.ComplementoConcepto != null && x.ComplementoConcepto.PorCuentadeTerceros != null) != null)
                        {
                            sAtributoEsquema += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                        }
                    }
                }
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    sAtributoEsquema += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // schemaLocation falls between two groups of xmlns attributes. Attribute order
                // means nothing to XML readers, but it fixes the textual layout of the bytes
                // returned.
                xmlWriter.WriteStartAttribute("xsi:schemaLocation");
                xmlWriter.WriteString(sAtributoEsquema.Trim());
                xmlWriter.WriteEndAttribute();

                // The nomina12 prefix is declared whenever NominaEntity12 is non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:nomina12");
                    xmlWriter.WriteString("http://www.sat.gob.mx/nomina12");
                    xmlWriter.WriteEndAttribute();
                }
                // notariospublicos and vehiculousado are declared on non-null objects, the same
                // test that later writes their complement elements.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:notariospublicos");
                    xmlWriter.WriteString("http://www.sat.gob.mx/notariospublicos");
                    xmlWriter.WriteEndAttribute();
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:vehiculousado");
                    xmlWriter.WriteString("http://www.sat.gob.mx/vehiculousado");
                    xmlWriter.WriteEndAttribute();
                }
                // pago20 uses the same three-part guard as its schema pair, so the prefix exists
                // exactly when pago20:Pagos will be written.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    xmlWriter.WriteStartAttribute("xmlns:pago20");
                    xmlWriter.WriteString("http://www.sat.gob.mx/Pagos20");
                    xmlWriter.WriteEndAttribute();
                }
                // The cartaporte31 prefix is declared for a non-null CartaPorte31, so
                // GeneraXml_CartaPorte31 can write prefixed nodes under it.
                if (comprobante.Complemento != null && comprobante.Complemento.CartaPorte31 != null)
                {
                    xmlWriter.WriteStartAttribute("xmlns:cartaporte31");
                    xmlWriter.WriteString("http://www.sat.gob.mx/CartaPorte31");
                    xmlWriter.WriteEndAttribute();
                }

                // Escribe los atributos del comprobante 
                xmlWriter.WriteStartAttribute("Version");
                // Version, Sello, NoCertificado, Certificado, Moneda, TipoDeComprobante,
                // ExportacionSAT and LugarExpedicion are all written with a direct Trim. Each must
                // be non-null on entry, or a NullReferenceException ends generation and no bytes
                // are returned.
                xmlWriter.WriteString(comprobante.Version.Trim());
                xmlWriter.WriteEndAttribute();

                // Serie and Folio are optional attributes, left out when null or empty.
                if (!String.IsNullOrEmpty(comprobante.Serie))
                {
                    xmlWriter.WriteStartAttribute("Serie");
                    xmlWriter.WriteString(comprobante.Serie.Trim());
                    xmlWriter.WriteEndAttribute();
                }

                if (!String.IsNullOrEmpty(comprobante.Folio))
                {
                    xmlWriter.WriteStartAttribute("Folio");
                    xmlWriter.WriteString(comprobante.Folio.ToString().Trim());
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("Fecha");
                // The "s" pattern gives year-month-day, a literal T, then hours, minutes and
                // seconds, with no fraction and no zone offset. Only the clock value of Fecha is
                // written, whatever its DateTimeKind.
                xmlWriter.WriteString(comprobante.Fecha.ToString("s").Replace(' ', 'T').Replace('/', '-').Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("Sello");
                // Sello is written exactly as supplied on the comprobante. This method does not
                // compute it.
                xmlWriter.WriteString(comprobante.Sello.Trim());
                xmlWriter.WriteEndAttribute();

                if (!String.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    xmlWriter.WriteStartAttribute("FormaPago");
                    xmlWriter.WriteString(comprobante.FormaPago.Trim());
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("NoCertificado");
                xmlWriter.WriteString(comprobante.NoCertificado.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("Certificado");
                xmlWriter.WriteString(comprobante.Certificado.Trim());
                xmlWriter.WriteEndAttribute();

                // IsNullOrWhiteSpace drops blank text as well as null. The three string.Compare
                // calls pass true to ignore case, so type letters "t", "p" and "n" also suppress
                // CondicionesDePago.
                if (!String.IsNullOrWhiteSpace(comprobante.CondicionesDePago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0)
                {
                    xmlWriter.WriteStartAttribute("CondicionesDePago");
                    xmlWriter.WriteString(comprobante.CondicionesDePago.Trim());
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("SubTotal");
                // When a payment complement is present, SubTotal goes out through plain ToString.
                // That keeps the decimal's own scale, so 0m prints "0" and 0.00m prints "0.00",
                // with no grouping applied. Otherwise the comprobante format applies: with N2,
                // 1234.5m becomes "1,234.50" and then "1234.50".
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    xmlWriter.WriteString(comprobante.SubTotal.ToString().Replace(",", "").Trim());
                }
                else
                {
                    //Dos decimales del comprobante
                    xmlWriter.WriteString(comprobante.SubTotal.ToString(formatoDosDecimalesComprobante).Replace(",", "").Trim());
                }
                xmlWriter.WriteEndAttribute();

                // Descuento is written only when positive. A zero or negative discount leaves the
                // attribute out.
                if (comprobante.Descuento > 0)
                {
                    xmlWriter.WriteStartAttribute("Descuento");
                    xmlWriter.WriteString(comprobante.Descuento.ToString(formatoDosDecimalesComprobante).Replace(",", "").Trim());
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("Moneda");
                xmlWriter.WriteString(comprobante.Moneda.Trim());
                xmlWriter.WriteEndAttribute();

                // TipoCambio is left out when not positive, or when Moneda is exactly "XXX" (a
                // case-sensitive comparison). A rate of exactly 1 prints as "1" through N0. Any
                // other rate uses six decimals: 17.1234m gives "17.123400".
                if (comprobante.TipoCambio > 0 && comprobante.Moneda != "XXX")
                {
                    xmlWriter.WriteStartAttribute("TipoCambio");
                    xmlWriter.WriteString((comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString("N0").Replace(",", "").Trim() : comprobante.TipoCambio.ToString("N6").Replace(",", "").Trim()));
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("Total");
                // Total follows the same two branches as SubTotal, so both are either raw or
                // formatted together.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    xmlWriter.WriteString(comprobante.Total.ToString().Replace(",", "").Trim());
                }
                else
                {
                    //Dos decimales del comprobante
                    xmlWriter.WriteString(comprobante.Total.ToString(formatoDosDecimalesComprobante).Replace(",", "").Trim());
                }
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("TipoDeComprobante");
                xmlWriter.WriteString(comprobante.TipoDeComprobante.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("Exportacion");
                xmlWriter.WriteString(comprobante.ExportacionSAT.Trim());
                xmlWriter.WriteEndAttribute();

                // MetodoPago is suppressed for types T and P only, so a type N comprobante with a
                // MetodoPago value still carries it.
                if (!String.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0)
                {
                    xmlWriter.WriteStartAttribute("MetodoPago");
                    xmlWriter.WriteString(comprobante.MetodoPago.Trim());
                    xmlWriter.WriteEndAttribute();
                }

                xmlWriter.WriteStartAttribute("LugarExpedicion");
                xmlWriter.WriteString(comprobante.LugarExpedicion.Trim());
                xmlWriter.WriteEndAttribute();

                if (!String.IsNullOrEmpty(comprobante.Confirmacion))
                {
                    xmlWriter.WriteStartAttribute("Confirmacion");
                    xmlWriter.WriteString(comprobante.Confirmacion.Trim());
                    xmlWriter.WriteEndAttribute();
                }

                // All three global-information values must be non-empty. If any one is missing the
                // whole cfdi:InformacionGlobal element is dropped, never written partially. When
                // present, it is the first child of the root.
                if (!String.IsNullOrEmpty(comprobante.PeriodicidadSAT) &&
                    !String.IsNullOrEmpty(comprobante.MesesSAT) &&
                    !String.IsNullOrEmpty(comprobante.AnioSAT))
                {
                    xmlWriter.WriteStartElement("cfdi:InformacionGlobal");

                    xmlWriter.WriteStartAttribute("Periodicidad");
                    xmlWriter.WriteString(comprobante.PeriodicidadSAT.Trim());
                    xmlWriter.WriteEndAttribute();

                    xmlWriter.WriteStartAttribute("Meses");
                    xmlWriter.WriteString(comprobante.MesesSAT.Trim());
                    xmlWriter.WriteEndAttribute();

                    // The attribute name contains ñ, which is a valid XML name character. The
                    // UTF-8 output encodes it as two bytes.
                    xmlWriter.WriteStartAttribute("Año");
                    xmlWriter.WriteString(comprobante.AnioSAT.Trim());
                    xmlWriter.WriteEndAttribute();

                    xmlWriter.WriteEndElement();
                }


                // Comienza a escribir el CffdiRelacionados
                if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    // The wrapper opens once the list has at least one entry. TipoRelacion is read
                    // with Trim, so it must be non-null at that point.
                    xmlWriter.WriteStartElement("cfdi:CfdiRelacionados");

                    xmlWriter.WriteStartAttribute("TipoRelacion");
                    xmlWriter.WriteString(comprobante.CfdiRelacionados.TipoRelacion.Trim());
                    xmlWriter.WriteEndAttribute();

                    foreach (CfdiRelacionado cfdiRelacionado in comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        // Entries with a null or empty UUID are skipped one by one. If every entry
                        // is skipped, the wrapper still appears, holding only its TipoRelacion
                        // attribute.
                        if (!string.IsNullOrEmpty(cfdiRelacionado.UUID))
                        {
                            xmlWriter.WriteStartElement("cfdi:CfdiRelacionado");

                            xmlWriter.WriteStartAttribute("UUID");
                            xmlWriter.WriteString(cfdiRelacionado.UUID.Trim());
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteEndElement();
                        }
                    }

                    xmlWriter.WriteEndElement();
                }

                // Comienza a escribir los datos del emisor
                xmlWriter.WriteStartElement("cfdi:Emisor");

                xmlWriter.WriteStartAttribute("Rfc");
                // Emisor Rfc, Nombre and RegimenFiscal are written unconditionally with Trim, so
                // all three must be non-null.
                xmlWriter.WriteString(comprobante.Emisor.Rfc.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("Nombre");
                xmlWriter.WriteString(comprobante.Emisor.Nombre.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("RegimenFiscal");
                xmlWriter.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                xmlWriter.WriteEndAttribute();

                // ToUpper().Equals("N") is the same case-insensitive test as the string.Compare
                // calls elsewhere. For type N, FacAtrAdquirente is never written, even when it has
                // a value.
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (!String.IsNullOrEmpty(comprobante.Emisor.FacAtrAdquirente))
                    {
                        xmlWriter.WriteStartAttribute("FacAtrAdquirente");
                        xmlWriter.WriteString(comprobante.Emisor.FacAtrAdquirente.Trim());
                        xmlWriter.WriteEndAttribute();
                    }
                }
                xmlWriter.WriteEndElement();

                // Comienza a escribir los datos del Receptor.
                xmlWriter.WriteStartElement("cfdi:Receptor");

                // Receptor Rfc, Nombre and DomicilioFiscalReceptor are required and trimmed. A
                // null value throws before the Receptor element is closed.
                xmlWriter.WriteStartAttribute("Rfc");
                xmlWriter.WriteString(comprobante.Receptor.Rfc.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("Nombre");
                xmlWriter.WriteString(comprobante.Receptor.Nombre.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("DomicilioFiscalReceptor");
                xmlWriter.WriteString(comprobante.Receptor.DomicilioFiscalReceptor.Trim());
                xmlWriter.WriteEndAttribute();

                // ResidenciaFiscal and NumRegIdTrib are suppressed for type N. For other types
                // each appears only when non-empty.
                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (!String.IsNullOrEmpty(comprobante.Receptor.ResidenciaFiscal))
                    {
                        xmlWriter.WriteStartAttribute("ResidenciaFiscal");
                        xmlWriter.WriteString(comprobante.Receptor.ResidenciaFiscal.Trim());
                        xmlWriter.WriteEndAttribute();
                    }
                }

                if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                {
                    if (!String.IsNullOrEmpty(comprobante.Receptor.NumRegIdTrib))
                    {
                        xmlWriter.WriteStartAttribute("NumRegIdTrib");
                        xmlWriter.WriteString(comprobante.Receptor.NumRegIdTrib.Trim());
                        xmlWriter.WriteEndAttribute();
                    }
                }

                // RegimenFiscalReceptor and UsoCFDI are required and trimmed, and they close the
                // attribute list of cfdi:Receptor.
                xmlWriter.WriteStartAttribute("RegimenFiscalReceptor");
                xmlWriter.WriteString(comprobante.Receptor.RegimenFiscalReceptor.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteStartAttribute("UsoCFDI");
                xmlWriter.WriteString(comprobante.Receptor.UsoCFDI.Trim());
                xmlWriter.WriteEndAttribute();

                xmlWriter.WriteEndElement();

                // Comienza a escribir los datos de los Conceptos
                xmlWriter.WriteStartElement("cfdi:Conceptos");

                //Dos decimales del concepto
                string formatoDosDecimalesConcepto = string.Format("N{0}", configuracion.CantidadDecimalesEnCFD);
                // formatoDosDecimalesConcepto, built just above from CantidadDecimalesEnCFD,
                // governs concept amounts and most complement amounts. It can differ from the
                // comprobante format: with 6 here, 2.5m gives "2.500000", while the comprobante
                // Total keeps its own count. Conceptos.Concepto is iterated with no null check, so
                // a comprobante without a concept list throws here. The earlier null checks only
                // guarded the namespace decisions.
                foreach (Concepto item in comprobante.Conceptos.Concepto)
                {
                    // Inside each concept the children are written in a fixed order: Impuestos,
                    // ACuentaTerceros, InformacionAduanera, CuentaPredial, ComplementoConcepto,
                    // then Parte. New nodes have to go in at the matching position to keep that
                    // sequence.
                    xmlWriter.WriteStartElement("cfdi:Concepto");

                    xmlWriter.WriteStartAttribute("ClaveProdServ");
                    xmlWriter.WriteString(item.ClaveProdServ.Trim());
                    xmlWriter.WriteEndAttribute();

                    // NoIdentificacion, like Unidad further down, is suppressed for type N. For
                    // other types it appears only when non-empty.
                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                    {
                        if (!String.IsNullOrEmpty(item.NoIdentificacion))
                        {
                            xmlWriter.WriteStartAttribute("NoIdentificacion");
                            xmlWriter.WriteString(item.NoIdentificacion.Trim());
                            xmlWriter.WriteEndAttribute();
                        }
                    }

                    // With a payment or payroll complement, Cantidad keeps its raw decimal text,
                    // so 1m stays "1" and 1.50m stays "1.50". Otherwise the concept format
                    // applies: with N2, 1m becomes "1.00". Plain decimal ToString adds no
                    // thousands separators, which is why the raw branch needs no comma removal.
                    xmlWriter.WriteStartAttribute("Cantidad");
                    //obtiene la cantidad sin perder precisión
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        xmlWriter.WriteString(item.Cantidad.ToString());
                    }
                    else
                    {
                        //obtiene la cantidad con los decimales requeridos por el SAT
                        xmlWriter.WriteString(item.Cantidad.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                    }
                    xmlWriter.WriteEndAttribute();

                    // ClaveUnidad, and Descripcion after it, are required and trimmed for every
                    // concept, whatever the comprobante type.
                    xmlWriter.WriteStartAttribute("ClaveUnidad");
                    xmlWriter.WriteString(item.ClaveUnidad.Trim());
                    xmlWriter.WriteEndAttribute();

                    if (!comprobante.TipoDeComprobante.ToUpper().Equals("N"))
                    {
                        if (!String.IsNullOrEmpty(item.Unidad))
                        {
                            xmlWriter.WriteStartAttribute("Unidad");
                            xmlWriter.WriteString(item.Unidad.Trim());
                            xmlWriter.WriteEndAttribute();
                        }
                    }

                    xmlWriter.WriteStartAttribute("Descripcion");
                    xmlWriter.WriteString(item.Descripcion.Trim());
                    xmlWriter.WriteEndAttribute();

                    // ValorUnitario switches on the same payment-or-payroll test as Cantidad. Its
                    // raw branch also strips commas, so both branches produce ungrouped text.
                    xmlWriter.WriteStartAttribute("ValorUnitario");
                    //obtiene el valor unitario sin perder precisión
                    if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
                    {
                        xmlWriter.WriteString(item.ValorUnitario.ToString().Replace(",", ""));
                    }
                    else
                    {
                        //obtiene el valor con los decimales requeridos por el SAT
                        xmlWriter.WriteString(item.ValorUnitario.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                    }
                    xmlWriter.WriteEndAttribute();

                    // Importe switches on the payment complement alone. In a payroll comprobante,
                    // Cantidad and ValorUnitario therefore stay raw while Importe takes the
                    // concept format: with N2, an Importe of 350m becomes "350.00".
                    xmlWriter.WriteStartAttribute("Importe");
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        //obtiene el importe sin perder precisión
                        xmlWriter.WriteString(item.Importe.ToString().Replace(",", ""));
                    }
                    else
                    {
                        //obtiene el importe con los decimales requeridos por el SAT
                        xmlWriter.WriteString(item.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                    }

                    xmlWriter.WriteEndAttribute();

                    // The concept Descuento is written only when positive, in the concept format.
                    if (item.Descuento > 0)
                    {
                        xmlWriter.WriteStartAttribute("Descuento");
                        xmlWriter.WriteString(item.Descuento.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                        xmlWriter.WriteEndAttribute();
                    }

                    // ObjetoImp is required on every concept and is read from the ObjetoImpuesto
                    // property.
                    xmlWriter.WriteStartAttribute("ObjetoImp");
                    xmlWriter.WriteString(item.ObjetoImpuesto.Trim());
                    xmlWriter.WriteEndAttribute();

                    // Concept taxes are skipped for type T (ignoring case) and when Impuestos is
                    // null. The wrapper opens only if Traslados or Retenciones holds entries. When
                    // one of those containers is non-null, its inner list must be non-null too,
                    // because Count is read on it directly.
                    if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && item.Impuestos != null)
                    {
                        if ((item.Impuestos.Traslados != null && item.Impuestos.Traslados.Traslado.Count > 0) || (item.Impuestos.Retenciones != null && item.Impuestos.Retenciones.Retencion.Count > 0))
                        {
                            xmlWriter.WriteStartElement("cfdi:Impuestos");

                            if (item.Impuestos.Traslados != null && item.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                // Within a concept, Traslados are written before Retenciones.
                                xmlWriter.WriteStartElement("cfdi:Traslados");

                                foreach (Traslado traslado in item.Impuestos.Traslados.Traslado)
                                {
                                    xmlWriter.WriteStartElement("cfdi:Traslado");

                                    // Base is left out when zero or negative. Every other traslado
                                    // attribute is decided independently of it.
                                    if (traslado.Base > 0)
                                    {
                                        xmlWriter.WriteStartAttribute("Base");
                                        xmlWriter.WriteString(traslado.Base.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("Impuesto");
                                    xmlWriter.WriteString(traslado.Impuesto.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TipoFactor");
                                    xmlWriter.WriteString(traslado.TipoFactor.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    // TasaOCuota is dropped only when the factor is exactly
                                    // "Exento" (case-sensitive here) and the rate is not above
                                    // zero. Rates use six decimals: 0.16m prints "0.160000".
                                    if (traslado.TasaOCuota > 0 || traslado.TipoFactor != "Exento")
                                    {
                                        xmlWriter.WriteStartAttribute("TasaOCuota");
                                        xmlWriter.WriteString(traslado.TasaOCuota.ToString("N6").Trim());
                                        //almacena la tasa
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    // Importe appears when it is positive or when the factor is
                                    // exactly "Tasa", and never for "Exento" in any letter case.
                                    // Traced: Tasa at rate 0 with Importe 0 writes TasaOCuota
                                    // "0.000000" and an Importe such as "0.00". Exento at rate 0
                                    // writes neither. Cuota with Importe 0 writes TasaOCuota but
                                    // no Importe.
                                    if (traslado.Importe > 0 || traslado.TipoFactor == "Tasa")
                                    {
                                        if (string.Compare(traslado.TipoFactor, "Exento", true) != 0)
                                        {
                                            xmlWriter.WriteStartAttribute("Importe");
                                            xmlWriter.WriteString(traslado.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                                xmlWriter.WriteEndElement();
                            }

                            //Retenciones
                            if (item.Impuestos.Retenciones != null && item.Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                xmlWriter.WriteStartElement("cfdi:Retenciones");

                                // Every retention attribute is unconditional: Base and Importe in
                                // the concept format, TasaOCuota with six decimals, Impuesto and
                                // TipoFactor trimmed.
                                foreach (Retencion retencion in item.Impuestos.Retenciones.Retencion)
                                {
                                    xmlWriter.WriteStartElement("cfdi:Retencion");

                                    xmlWriter.WriteStartAttribute("Base");
                                    xmlWriter.WriteString(retencion.Base.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("Impuesto");
                                    xmlWriter.WriteString(retencion.Impuesto.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TipoFactor");
                                    xmlWriter.WriteString(retencion.TipoFactor.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TasaOCuota");
                                    xmlWriter.WriteString(retencion.TasaOCuota.ToString("N6").Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("Importe");
                                    xmlWriter.WriteString(retencion.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteEndElement();
                                }
                                xmlWriter.WriteEndElement();
                            }

                            xmlWriter.WriteEndElement();
                        }
                    }

                    // ACuentaTerceros is filled from the PorCuentadeTerceros data: RFC, Nombre,
                    // RegimenFiscal and the CodigoPostal of InformacionFiscalTercero, written
                    // without Trim. InformacionFiscalTercero has to be non-null at this point,
                    // because its CodigoPostal is read without a check.
                    if (item.ComplementoConcepto != null)
                    {
                        if (item.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            xmlWriter.WriteStartElement("cfdi:ACuentaTerceros");

                            xmlWriter.WriteStartAttribute("RfcACuentaTerceros");
                            xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.RFC);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("NombreACuentaTerceros");
                            xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.Nombre);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("RegimenFiscalACuentaTerceros");
                            xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.RegimenFiscal);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("DomicilioFiscalACuentaTerceros");
                            xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteEndElement();
                        }
                    }

                    // Each customs entry becomes its own cfdi:InformacionAduanera element,
                    // directly under the concept, carrying an untrimmed NumeroPedimento.
                    if (item.InformacionAduanera != null && item.InformacionAduanera.Count > 0)
                    {
                        foreach (InformacionAduanera informacionAduanera in item.InformacionAduanera)
                        {
                            xmlWriter.WriteStartElement("cfdi:InformacionAduanera");

                            xmlWriter.WriteStartAttribute("NumeroPedimento");
                            xmlWriter.WriteString(informacionAduanera.NumeroPedimento);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteEndElement();
                        }
                    }


                    // Cuenta predial opcional
                    if (item.CuentaPredial != null)
                    {
                        // CuentaPredial is written only when the object exists. Its Numero is
                        // trimmed, so it must be non-null.
                        xmlWriter.WriteStartElement("cfdi:CuentaPredial");

                        xmlWriter.WriteStartAttribute("Numero");
                        xmlWriter.WriteString(item.CuentaPredial.Numero.Trim());
                        xmlWriter.WriteEndAttribute();

                        xmlWriter.WriteEndElement();
                    }

                    //complemento concepto terceros

                    #region cfdi:ComplementoConcepto
                    if (item.ComplementoConcepto != null && item.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        // cfdi:ComplementoConcepto is opened only for the third-party case. The
                        // terceros:PorCuentadeTerceros node inside it relies on the terceros
                        // prefix that the root declared under the same condition.
                        xmlWriter.WriteStartElement("cfdi:ComplementoConcepto");
                        if (item.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            #region terceros:PorCuentadeTerceros
                            xmlWriter.WriteStartElement("terceros:PorCuentadeTerceros");

                            // Version, RFC and Nombre are trimmed before the emptiness test, so
                            // each must be non-null. A value made only of spaces is left out.
                            if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.Version.Trim()))
                            {
                                xmlWriter.WriteStartAttribute("version");
                                xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()))
                            {
                                xmlWriter.WriteStartAttribute("rfc");
                                xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()))
                            {
                                xmlWriter.WriteStartAttribute("nombre");
                                xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            #region terceros:InformacionFiscalTercero
                            // Each address field of InformacionFiscalTercero is trimmed before its
                            // emptiness test, so every field must be non-null when the object
                            // exists. Empty fields are left out, and the attribute names are lower
                            // camel case.
                            if (item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                            {
                                xmlWriter.WriteStartElement("terceros:InformacionFiscalTercero ");

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()))
                                {                                                                        
                                    xmlWriter.WriteStartAttribute("calle");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("noExterior");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("noInterior");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()))
                                {

                                    xmlWriter.WriteStartAttribute("colonia");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("localidad");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("referencia");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("municipio");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("estado");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("pais");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("codigoPostal");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }
                            #endregion

                            #region terceros:InformacionAduanera
                            // The third-party InformacionAduanera is a single object here. Numero
                            // and Aduana are null-checked before Trim. fecha is left out when it
                            // equals new DateTime(), which is DateTime.MinValue, and otherwise is
                            // written as year-month-day only.
                            if (item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                            {
                                xmlWriter.WriteStartElement("terceros:InformacionAduanera");

                                if (!String.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                {
                                    xmlWriter.WriteStartAttribute("numero");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != new DateTime())
                                {
                                    xmlWriter.WriteStartAttribute("fecha");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!String.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                {
                                    xmlWriter.WriteStartAttribute("aduana");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }
                            #endregion

                            #region terceros:Parte
                            // Each Parte becomes its own terceros:Parte element. cantidad always
                            // uses six decimals regardless of configuration, so 3m prints
                            // "3.000000".
                            if (item.ComplementoConcepto.PorCuentadeTerceros.Parte != null && item.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte parte in item.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                {
                                    xmlWriter.WriteStartElement("terceros:Parte");

                                    xmlWriter.WriteStartAttribute("cantidad");
                                    xmlWriter.WriteString(parte.Cantidad.ToString("N6").Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(parte.Unidad))
                                    {
                                        xmlWriter.WriteStartAttribute("unidad");
                                        xmlWriter.WriteString(parte.Unidad.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(parte.NoIdentificacion))
                                    {
                                        xmlWriter.WriteStartAttribute("noIdentificacion");
                                        xmlWriter.WriteString(parte.NoIdentificacion.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(parte.Descripcion))
                                    {
                                        xmlWriter.WriteStartAttribute("descripcion");
                                        xmlWriter.WriteString(parte.Descripcion);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    // valorUnitario and importe are left out when zero or
                                    // negative, and use the concept format otherwise.
                                    if (parte.ValorUnitario > 0)
                                    {
                                        xmlWriter.WriteStartAttribute("valorUnitario");
                                        xmlWriter.WriteString(parte.ValorUnitario.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (parte.Importe > 0)
                                    {
                                        xmlWriter.WriteStartAttribute("importe");
                                        xmlWriter.WriteString(parte.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    // A parte's customs entries nest inside that terceros:Parte
                                    // element, following the same null, empty and default-date
                                    // rules as the concept-level third-party block.
                                    if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera informacionAduanera in parte.InformacionAduanera)
                                        {
                                            xmlWriter.WriteStartElement("terceros:InformacionAduanera");

                                            if (!string.IsNullOrEmpty(informacionAduanera.Numero))
                                            {
                                                xmlWriter.WriteStartAttribute("numero");
                                                xmlWriter.WriteString(informacionAduanera.Numero.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            if (informacionAduanera.Fecha != new DateTime())
                                            {
                                                xmlWriter.WriteStartAttribute("fecha");
                                                xmlWriter.WriteString(informacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            if (!String.IsNullOrEmpty(informacionAduanera.Aduana))
                                            {
                                                xmlWriter.WriteStartAttribute("aduana");
                                                xmlWriter.WriteString(informacionAduanera.Aduana.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            xmlWriter.WriteEndElement();
                                        }
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                            }
                            #endregion

                            #region terceros:CuentaPredial
                            // CuentaPredial needs a non-null Numero once the object exists,
                            // because Trim is called on it inside the guard.
                            if (item.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                            {
                                xmlWriter.WriteStartElement("terceros:CuentaPredial");

                                if (!String.IsNullOrEmpty(item.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("numero");
                                    xmlWriter.WriteString(item.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }
                            #endregion

                            #region terceros:Impuestos
                            // terceros:Impuestos is written whenever the Impuestos object is
                            // non-null, even if both lists are empty. Retenciones come before
                            // Traslados in this block.
                            if (item.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                            {
                                xmlWriter.WriteStartElement("terceros:Impuestos");

                                #region terceros:Retenciones
                                if (item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                {
                                    xmlWriter.WriteStartElement("terceros:Retenciones");

                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retencion in item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                    {
                                        xmlWriter.WriteStartElement("terceros:Retencion");

                                        xmlWriter.WriteStartAttribute("impuesto");
                                        // impuesto is the member name that enumImpuestoRetencion
                                        // gives to the stored value. Enum.GetName returns null for
                                        // a value with no named member, and the Trim that follows
                                        // would then throw.
                                        xmlWriter.WriteString(Enum.GetName(typeof(CFDLib.Enumerations.enumImpuestoRetencion), retencion.Impuesto).Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("importe");
                                        xmlWriter.WriteString(retencion.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                                #endregion

                                #region terceros:Traslados
                                if (item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                {
                                    xmlWriter.WriteStartElement("terceros:Traslados");

                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado traslado in item.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                    {
                                        xmlWriter.WriteStartElement("terceros:Traslado");

                                        xmlWriter.WriteStartAttribute("impuesto");
                                        xmlWriter.WriteString(traslado.Impuesto.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("tasa");
                                        // tasa uses the concept format: with N2, 0.16m prints
                                        // "0.16"; with N6, "0.160000". Unlike the cfdi-level
                                        // TasaOCuota, no fixed six decimals apply here.
                                        xmlWriter.WriteString(traslado.Tasa.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("importe");
                                        xmlWriter.WriteString(traslado.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                                #endregion

                                xmlWriter.WriteEndElement();
                            }
                            #endregion

                            xmlWriter.WriteEndElement();
                        }

                        xmlWriter.WriteEndElement();
                    }
                    #endregion

                    // cfdi:Parte entries close the concept. Cantidad is fixed at six decimals,
                    // Descripcion is required and written untrimmed, and ValorUnitario and Importe
                    // are left out unless positive.
                    if (item.Parte != null && item.Parte.Count > 0)
                    {
                        foreach (Parte parte in item.Parte)
                        {
                            xmlWriter.WriteStartElement("cfdi:Parte");

                            xmlWriter.WriteStartAttribute("ClaveProdServ");
                            xmlWriter.WriteString(parte.ClaveProdServ.Trim());
                            xmlWriter.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(parte.NoIdentificacion))
                            {
                                xmlWriter.WriteStartAttribute("NoIdentificacion");
                                xmlWriter.WriteString(parte.NoIdentificacion.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            xmlWriter.WriteStartAttribute("Cantidad");
                            xmlWriter.WriteString(parte.Cantidad.ToString("N6").Replace(",", ""));
                            xmlWriter.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(parte.Unidad))
                            {
                                xmlWriter.WriteStartAttribute("Unidad");
                                xmlWriter.WriteString(parte.Unidad.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            xmlWriter.WriteStartAttribute("Descripcion");
                            xmlWriter.WriteString(parte.Descripcion);
                            xmlWriter.WriteEndAttribute();

                            if (parte.ValorUnitario > 0)
                            {
                                xmlWriter.WriteStartAttribute("ValorUnitario");
                                xmlWriter.WriteString(parte.ValorUnitario.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();
                            }

                            if (parte.Importe > 0)
                            {
                                xmlWriter.WriteStartAttribute("Importe");
                                xmlWriter.WriteString(parte.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();
                            }

                            if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                            {
                                // Customs entries of a parte are nested inside its cfdi:Parte,
                                // each carrying the untrimmed NumeroPedimento.
                                foreach (InformacionAduanera informacionAduanera in parte.InformacionAduanera)
                                {
                                    xmlWriter.WriteStartElement("cfdi:InformacionAduanera");

                                    xmlWriter.WriteStartAttribute("NumeroPedimento");
                                    xmlWriter.WriteString(informacionAduanera.NumeroPedimento);
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteEndElement();
                                }
                            }


                            xmlWriter.WriteEndElement();
                        }
                    }

                    // This closes one cfdi:Concept. The end call after the loop closes
                    // cfdi:Conceptos, which is always written, even when the list is empty.
                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteEndElement();

                // Comprobante-level taxes are skipped for types T, P and N (ignoring case). They
                // also need at least one entry in either list; this guard null-checks both
                // containers and their inner lists.
                if (string.Compare(comprobante.TipoDeComprobante, "T", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "P", true) != 0 && string.Compare(comprobante.TipoDeComprobante, "N", true) != 0 && comprobante.Impuestos != null)
                {
                    if ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) ||
                        (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0))
                    {
                        xmlWriter.WriteStartElement("cfdi:Impuestos");

                        // TotalImpuestosRetenidos uses the comprobante format and is written only
                        // when positive.
                        if (comprobante.Impuestos.TotalImpuestosRetenidos > 0)
                        {
                            xmlWriter.WriteStartAttribute("TotalImpuestosRetenidos");
                            xmlWriter.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(formatoDosDecimalesComprobante).Replace(",", ""));
                            xmlWriter.WriteEndAttribute();
                        }

                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            // Exento turns true, and the loop stops, at the first traslado whose
                            // factor is not exactly "Exento". It stays false only if every entry
                            // is "Exento". Traced: the factors Exento then Tasa give true, so
                            // TotalImpuestosTrasladados is written; Exento, Exento gives false, so
                            // the total is left out.
                            bool Exento = true;
                            foreach (Traslado item in comprobante.Impuestos.Traslados.Traslado)
                            {
                                if (item.TipoFactor == "Exento")
                                {
                                    Exento = false;
                                }
                                else
                                {
                                    Exento = true;
                                    break;
                                }
                            }

                            if (Exento)
                            {
                                xmlWriter.WriteStartAttribute("TotalImpuestosTrasladados");
                                xmlWriter.WriteString(comprobante.Impuestos.TotalImpuestosTraslados.ToString(formatoDosDecimalesComprobante).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();
                            }
                        }

                        if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                        {
                            // At this level Retenciones come before Traslados, the reverse of the
                            // concept level. Each retention carries only Impuesto and Importe.
                            xmlWriter.WriteStartElement("cfdi:Retenciones");

                            foreach (Retencion retencion in comprobante.Impuestos.Retenciones.Retencion)
                            {
                                xmlWriter.WriteStartElement("cfdi:Retencion");

                                xmlWriter.WriteStartAttribute("Impuesto");
                                xmlWriter.WriteString(retencion.Impuesto.Trim());
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("Importe");
                                xmlWriter.WriteString(retencion.Importe.ToString(formatoDosDecimalesComprobante).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteEndElement();
                            }

                            xmlWriter.WriteEndElement();
                        }

                        if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                        {
                            xmlWriter.WriteStartElement("cfdi:Traslados");

                            foreach (Traslado item in comprobante.Impuestos.Traslados.Traslado)
                            {
                                xmlWriter.WriteStartElement("cfdi:Traslado");

                                // Base is always written here, unlike the concept level, where a
                                // Base of zero is left out.
                                xmlWriter.WriteStartAttribute("Base");
                                xmlWriter.WriteString(item.Base.ToString(formatoDosDecimalesComprobante).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                //almacena el impuesto
                                xmlWriter.WriteStartAttribute("Impuesto");
                                xmlWriter.WriteString(item.Impuesto.Trim());
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("TipoFactor");
                                xmlWriter.WriteString(item.TipoFactor.Trim());
                                xmlWriter.WriteEndAttribute();

                                // Any nonzero rate is written here, negative ones included, while
                                // the concept level tests for a positive rate. Only an exact
                                // "Exento" at zero drops TasaOCuota.
                                if (item.TasaOCuota != 0 || item.TipoFactor != "Exento")
                                {
                                    xmlWriter.WriteStartAttribute("TasaOCuota");
                                    xmlWriter.WriteString(item.TasaOCuota.ToString("N6").Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                // Importe is left out for an exempt factor in any letter case, and
                                // written in the comprobante format otherwise.
                                if (string.Compare(item.TipoFactor, "Exento", true) != 0)
                                {
                                    xmlWriter.WriteStartAttribute("Importe");
                                    xmlWriter.WriteString(item.Importe.ToString(formatoDosDecimalesComprobante).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }

                            xmlWriter.WriteEndElement();
                        }


                        xmlWriter.WriteEndElement();
                    }
                }

                // Comienza a escribir el Complemento
                if (comprobante.Complemento != null)
                {
                    // cfdi:Complemento opens only if at least one complement has content by these
                    // tests. A Complemento object with nothing in it adds no element at all.
                    // ServiciosParciales and INEConstruccion count only when non-empty, while
                    // CartaPorte31, NotariosPublicos, VehiculoUsado and ImpuestosLocales count
                    // when merely non-null.
                    if (comprobante.Complemento.NominaEntity12 != null
                        || comprobante.Complemento.ImpuestosLocales != null
                        || (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        || comprobante.Complemento.CartaPorte31 != null
                        || (comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                        || (comprobante.Complemento.INEConstruccion != null && comprobante.Complemento.INEConstruccion.Count > 0)
                        || comprobante.Complemento.NotariosPublicos != null
                        || (comprobante.Complemento.ServiciosParciales != null && comprobante.Complemento.ServiciosParciales.Count > 0)
                        || comprobante.Complemento.VehiculoUsado != null
                        || (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                       )
                    {
                        xmlWriter.WriteStartElement("cfdi:Complemento");


                        #region cfdi:Complemento  Impuestos locales
                        if (comprobante.Complemento.ImpuestosLocales != null)
                        {
                            var impLocalesEntity = comprobante.Complemento.ImpuestosLocales;

                            // implocal:ImpuestosLocales is written for a non-null entity. Its
                            // version attribute is required and trimmed.
                            xmlWriter.WriteStartElement("implocal:ImpuestosLocales");

                            xmlWriter.WriteStartAttribute("version");
                            xmlWriter.WriteString(impLocalesEntity.Version.Trim());
                            xmlWriter.WriteEndAttribute();

                            // TotaldeRetenciones and TotaldeTraslados are nullable: null leaves
                            // the attribute out, while zero is written as "0.00". Local tax
                            // amounts use a fixed N2, not either configured decimal count.
                            if (impLocalesEntity.TotaldeRetenciones != null)
                            {
                                xmlWriter.WriteStartAttribute("TotaldeRetenciones");
                                xmlWriter.WriteString(impLocalesEntity.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            if (impLocalesEntity.TotaldeTraslados != null)
                            {
                                xmlWriter.WriteStartAttribute("TotaldeTraslados");
                                xmlWriter.WriteString(impLocalesEntity.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            // RetencionesLocales, and TrasladosLocales below, must be non-null,
                            // since Count is read on them directly. Each entry becomes its own
                            // implocal:RetencionesLocales element rather than a child of a shared
                            // wrapper.
                            if (impLocalesEntity.RetencionesLocales.Count > 0)
                            {
                                foreach (RetencionLocalEntity retencion in impLocalesEntity.RetencionesLocales)
                                {
                                    xmlWriter.WriteStartElement("implocal:RetencionesLocales");

                                    xmlWriter.WriteStartAttribute("ImpLocRetenido");
                                    xmlWriter.WriteString(retencion.ImpLocRetenido.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TasadeRetencion");
                                    // Rates and amounts here use N2: a rate of 3m prints "3.00",
                                    // and an importe of 1234.5m prints "1234.50" after the comma
                                    // is removed.
                                    xmlWriter.WriteString(retencion.TasadeRetencion.ToString("N2").Replace(",", "").Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("Importe");
                                    xmlWriter.WriteString(retencion.Importe.ToString("N2").Replace(",", "").Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteEndElement();
                                }

                            }

                            if (impLocalesEntity.TrasladosLocales.Count > 0)
                            {
                                foreach (TrasladoLocalEntity traslado in impLocalesEntity.TrasladosLocales)
                                {
                                    // Each local transfer is likewise its own
                                    // implocal:TrasladosLocales element, with the same N2
                                    // formatting as the retentions.
                                    xmlWriter.WriteStartElement("implocal:TrasladosLocales");

                                    xmlWriter.WriteStartAttribute("ImpLocTrasladado");
                                    xmlWriter.WriteString(traslado.ImpLocTrasladado.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TasadeTraslado");
                                    xmlWriter.WriteString(traslado.TasadeTraslado.ToString("N2").Replace(",", "").Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("Importe");
                                    xmlWriter.WriteString(traslado.Importe.ToString("N2").Replace(",", "").Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteEndElement();
                                }

                            }
                            xmlWriter.WriteEndElement();
                        }
                        #endregion







                        #region cfdi:Complemento - Complemento de Nomina
                        // One nomina12:Nomina element is written per list entry, all inside the
                        // same cfdi:Complemento. An empty list writes no payroll node.
                        if (comprobante.Complemento.NominaEntity12 != null)
                        {
                            foreach (NominaEntity nomina in comprobante.Complemento.NominaEntity12)
                            {
                                xmlWriter.WriteStartElement("nomina12:Nomina");

                                xmlWriter.WriteStartAttribute("Version");
                                // Version and TipoNomina are required and trimmed. The three dates
                                // after them keep only year-month-day, dropping any time of day.
                                xmlWriter.WriteString(nomina.Version.Trim());
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("TipoNomina");
                                xmlWriter.WriteString(nomina.TipoNomina.Trim());
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("FechaPago");
                                xmlWriter.WriteString(nomina.FechaPago.ToString("yyyy-MM-dd"));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("FechaInicialPago");
                                xmlWriter.WriteString(nomina.FechaInicialPago.ToString("yyyy-MM-dd"));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("FechaFinalPago");
                                xmlWriter.WriteString(nomina.FechaFinalPago.ToString("yyyy-MM-dd"));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("NumDiasPagados");
                                // NumDiasPagados uses three decimals: 15m prints "15.000" and
                                // 15.5m prints "15.500".
                                xmlWriter.WriteString(nomina.NumDiasPagados.ToString("N3").Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                // TotalPercepciones and TotalDeducciones are left out when zero,
                                // and use the concept format otherwise.
                                if (nomina.TotalPercepciones != decimal.Zero)
                                {
                                    xmlWriter.WriteStartAttribute("TotalPercepciones");
                                    xmlWriter.WriteString(nomina.TotalPercepciones.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (nomina.TotalDeducciones != decimal.Zero)
                                {
                                    xmlWriter.WriteStartAttribute("TotalDeducciones");
                                    xmlWriter.WriteString(nomina.TotalDeducciones.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();
                                }

                                // TotalOtrosPagos is considered only when OtrosPagos has entries.
                                // A nonzero total is always written. A zero total is still
                                // written, as zero in the concept format, when the list holds
                                // exactly one entry whose TipoOtroPago is "002". Any other zero
                                // case leaves the attribute out.
                                if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                                {
                                    if (nomina.TotalOtrosPagos != decimal.Zero)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalOtrosPagos");
                                        xmlWriter.WriteString(nomina.TotalOtrosPagos.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    else
                                    {
                                        if (nomina.OtrosPagos.Count == 1 && nomina.OtrosPagos[0].TipoOtroPago == "002" && nomina.TotalOtrosPagos == decimal.Zero)
                                        {
                                            xmlWriter.WriteStartAttribute("TotalOtrosPagos");
                                            xmlWriter.WriteString(nomina.TotalOtrosPagos.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                    }
                                }

                                // In the payroll Emisor, Curp, RegistroPatronal and
                                // RfcPatronOrigen are optional and written untrimmed. The element
                                // itself appears whenever the Emisor object is non-null.
                                if (nomina.Emisor != null)
                                {
                                    xmlWriter.WriteStartElement("nomina12:Emisor");

                                    if (!String.IsNullOrEmpty(nomina.Emisor.Curp))
                                    {
                                        xmlWriter.WriteStartAttribute("Curp");
                                        xmlWriter.WriteString(nomina.Emisor.Curp);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Emisor.RegistroPatronal))
                                    {
                                        xmlWriter.WriteStartAttribute("RegistroPatronal");
                                        xmlWriter.WriteString(nomina.Emisor.RegistroPatronal);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Emisor.RfcPatronOrigen))
                                    {
                                        xmlWriter.WriteStartAttribute("RfcPatronOrigen");
                                        xmlWriter.WriteString(nomina.Emisor.RfcPatronOrigen);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (nomina.Emisor.EntidadSNCF != null)
                                    {
                                        // EntidadSNCF nests inside the payroll Emisor.
                                        // OrigenRecurso is required and trimmed.
                                        // MontoRecursoPropio is always written;
                                        // WriteAttributeString produces the same output as the
                                        // start/string/end triples used elsewhere.
                                        xmlWriter.WriteStartElement("nomina12:EntidadSNCF");

                                        xmlWriter.WriteStartAttribute("OrigenRecurso");
                                        xmlWriter.WriteString(nomina.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteAttributeString("MontoRecursoPropio", nomina.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(formatoDosDecimalesConcepto).Replace(",", ""));

                                        xmlWriter.WriteEndElement();
                                    }
                                    xmlWriter.WriteEndElement();
                                }

                                if (nomina.Receptor != null)
                                {
                                    // In the payroll Receptor, TipoRegimen and ClaveEntFed are
                                    // trimmed without a null check. TipoContrato, NumEmpleado and
                                    // PeriodicidadPago are written as given, and every other
                                    // attribute is optional.
                                    xmlWriter.WriteStartElement("nomina12:Receptor");

                                    if (!String.IsNullOrEmpty(nomina.Receptor.Curp))
                                    {
                                        xmlWriter.WriteStartAttribute("Curp");
                                        xmlWriter.WriteString(nomina.Receptor.Curp.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Receptor.NumSeguridadSocial))
                                    {
                                        xmlWriter.WriteStartAttribute("NumSeguridadSocial");
                                        xmlWriter.WriteString(nomina.Receptor.NumSeguridadSocial.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    // FechaInicioRelLaboral is left out when it equals the default
                                    // DateTime, and otherwise written as year-month-day.
                                    if (nomina.Receptor.FechaInicioRelLaboral != new DateTime())
                                    {
                                        xmlWriter.WriteStartAttribute("FechaInicioRelLaboral");
                                        xmlWriter.WriteString(nomina.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(nomina.Receptor.Antigüedad))
                                    {
                                        // The attribute name keeps the ü of the property name. It
                                        // is a valid XML name character and is UTF-8 encoded.
                                        xmlWriter.WriteStartAttribute("Antigüedad");
                                        xmlWriter.WriteString(nomina.Receptor.Antigüedad.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("TipoContrato");
                                    xmlWriter.WriteString(nomina.Receptor.TipoContrato);
                                    xmlWriter.WriteEndAttribute();

                                    if (!String.IsNullOrEmpty(nomina.Receptor.Sindicalizado))
                                    {
                                        xmlWriter.WriteStartAttribute("Sindicalizado");
                                        xmlWriter.WriteString(nomina.Receptor.Sindicalizado);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Receptor.TipoJornada))
                                    {
                                        xmlWriter.WriteStartAttribute("TipoJornada");
                                        xmlWriter.WriteString(nomina.Receptor.TipoJornada.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("TipoRegimen");
                                    xmlWriter.WriteString(nomina.Receptor.TipoRegimen.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("NumEmpleado");
                                    xmlWriter.WriteString(nomina.Receptor.NumEmpleado);
                                    xmlWriter.WriteEndAttribute();

                                    if (!String.IsNullOrEmpty(nomina.Receptor.Departamento))
                                    {
                                        xmlWriter.WriteStartAttribute("Departamento");
                                        xmlWriter.WriteString(nomina.Receptor.Departamento);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Receptor.Puesto))
                                    {
                                        xmlWriter.WriteStartAttribute("Puesto");
                                        xmlWriter.WriteString(nomina.Receptor.Puesto);
                                        xmlWriter.WriteEndAttribute();
                                    }


                                    if (!String.IsNullOrEmpty(nomina.Receptor.RiesgoPuesto))
                                    {
                                        xmlWriter.WriteStartAttribute("RiesgoPuesto");
                                        xmlWriter.WriteString(nomina.Receptor.RiesgoPuesto.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("PeriodicidadPago");
                                    xmlWriter.WriteString(nomina.Receptor.PeriodicidadPago);
                                    xmlWriter.WriteEndAttribute();

                                    if (!String.IsNullOrEmpty(nomina.Receptor.Banco))
                                    {
                                        xmlWriter.WriteStartAttribute("Banco");
                                        xmlWriter.WriteString(nomina.Receptor.Banco.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!String.IsNullOrEmpty(nomina.Receptor.CuentaBancaria))
                                    {
                                        xmlWriter.WriteStartAttribute("CuentaBancaria");
                                        xmlWriter.WriteString(nomina.Receptor.CuentaBancaria.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    // SalarioBaseCotApor and SalarioDiarioIntegrado are left out
                                    // when zero, and use the concept format otherwise.
                                    if (nomina.Receptor.SalarioBaseCotApor != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("SalarioBaseCotApor");
                                        xmlWriter.WriteString(nomina.Receptor.SalarioBaseCotApor.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (nomina.Receptor.SalarioDiarioIntegrado != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("SalarioDiarioIntegrado");
                                        xmlWriter.WriteString(nomina.Receptor.SalarioDiarioIntegrado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("ClaveEntFed");
                                    xmlWriter.WriteString(nomina.Receptor.ClaveEntFed.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    if (nomina.Receptor.SubContrataciones != null && nomina.Receptor.SubContrataciones.Count > 0)
                                    {
                                        // Each SubContratacion nests inside the payroll Receptor,
                                        // with RfcLabora trimmed and PorcentajeTiempo in the
                                        // concept format: with N2, 50m prints "50.00".
                                        foreach (SubContratacionEntity subContratacion in nomina.Receptor.SubContrataciones)
                                        {
                                            xmlWriter.WriteStartElement("nomina12:SubContratacion");

                                            xmlWriter.WriteStartAttribute("RfcLabora");
                                            xmlWriter.WriteString(subContratacion.RfcLabora.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("PorcentajeTiempo");
                                            xmlWriter.WriteString(subContratacion.PorcentajeTiempo.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteEndElement();
                                        }
                                    }

                                    xmlWriter.WriteEndElement();
                                }


                                // Percepciones is written only when its inner list has entries, so
                                // that list must be non-null whenever the container exists.
                                // TotalSueldos, TotalSeparacionIndemnizacion and
                                // TotalJubilacionPensionRetiro are left out at zero. TotalGravado
                                // and TotalExento are always present, even when zero.
                                if (nomina.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                                {
                                    xmlWriter.WriteStartElement("nomina12:Percepciones");

                                    if (nomina.Percepciones.TotalSueldos != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalSueldos");
                                        xmlWriter.WriteString(nomina.Percepciones.TotalSueldos.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (nomina.Percepciones.TotalSeparacionIndemnizacion != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                        xmlWriter.WriteString(nomina.Percepciones.TotalSeparacionIndemnizacion.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (nomina.Percepciones.TotalJubilacionPensionRetiro != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                        xmlWriter.WriteString(nomina.Percepciones.TotalJubilacionPensionRetiro.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteStartAttribute("TotalGravado");
                                    xmlWriter.WriteString(nomina.Percepciones.TotalGravado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("TotalExento");
                                    xmlWriter.WriteString(nomina.Percepciones.TotalExento.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();

                                    // Carga las percepciones
                                    foreach (PercepcionEntity percepcion in nomina.Percepciones.Percepciones)
                                    {
                                        // Each Percepcion always carries TipoPercepcion, Clave,
                                        // Concepto, ImporteGravado and ImporteExento, the last two
                                        // in the concept format even when zero.
                                        xmlWriter.WriteStartElement("nomina12:Percepcion");

                                        xmlWriter.WriteStartAttribute("TipoPercepcion");
                                        xmlWriter.WriteString(percepcion.TipoPercepcion.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Clave");
                                        xmlWriter.WriteString(percepcion.Clave);
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Concepto");
                                        xmlWriter.WriteString(percepcion.Concepto);
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("ImporteGravado");
                                        xmlWriter.WriteString(percepcion.ImporteGravado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("ImporteExento");
                                        xmlWriter.WriteString(percepcion.ImporteExento.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        if (percepcion.AccionesOTitulos != null)
                                        {
                                            // AccionesOTitulos nests inside its Percepcion, with
                                            // both values always written in the concept format.
                                            xmlWriter.WriteStartElement("nomina12:AccionesOTitulos");

                                            xmlWriter.WriteStartAttribute("ValorMercado");
                                            xmlWriter.WriteString(percepcion.AccionesOTitulos.ValorMercado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("PrecioAlOtorgarse");
                                            xmlWriter.WriteString(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteEndElement();
                                        }

                                        // Escribe los elementos de percepcion

                                        if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                        {
                                            foreach (HorasExtraEntity horasExtra in percepcion.HorasExtra)
                                            {
                                                // HorasExtra entries nest inside their Percepcion.
                                                // Dias and HorasExtra use plain ToString, and
                                                // ImportePagado uses the concept format.
                                                xmlWriter.WriteStartElement("nomina12:HorasExtra");

                                                xmlWriter.WriteStartAttribute("Dias");
                                                xmlWriter.WriteString(horasExtra.Dias.ToString());
                                                xmlWriter.WriteEndAttribute();

                                                xmlWriter.WriteStartAttribute("TipoHoras");
                                                xmlWriter.WriteString(horasExtra.TipoHoras);
                                                xmlWriter.WriteEndAttribute();

                                                xmlWriter.WriteStartAttribute("HorasExtra");
                                                xmlWriter.WriteString(horasExtra.HorasExtra.ToString());
                                                xmlWriter.WriteEndAttribute();

                                                xmlWriter.WriteStartAttribute("ImportePagado");
                                                xmlWriter.WriteString(horasExtra.ImportePagado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                                xmlWriter.WriteEndAttribute();

                                                xmlWriter.WriteEndElement();
                                            }
                                        }

                                        xmlWriter.WriteEndElement();

                                    }

                                    // JubilacionPensionRetiro and SeparacionIndemnizacion are
                                    // written after every Percepcion child, but still inside
                                    // nomina12:Percepciones.
                                    if (nomina.Percepciones.JubilacionPensionRetiro != null)
                                    {
                                        xmlWriter.WriteStartElement("nomina12:JubilacionPensionRetiro");

                                        // TotalUnaExhibicion, TotalParcialidad and MontoDiario are
                                        // left out at zero. IngresoAcumulable and
                                        // IngresoNoAcumulable are always written.
                                        if (nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                        {
                                            xmlWriter.WriteStartAttribute("TotalUnaExhibicion");
                                            xmlWriter.WriteString(nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                        {
                                            xmlWriter.WriteStartAttribute("TotalParcialidad");
                                            xmlWriter.WriteString(nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (nomina.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                        {
                                            xmlWriter.WriteStartAttribute("MontoDiario");
                                            xmlWriter.WriteString(nomina.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        xmlWriter.WriteStartAttribute("IngresoAcumulable");
                                        xmlWriter.WriteString(nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("IngresoNoAcumulable");
                                        xmlWriter.WriteString(nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }

                                    if (nomina.Percepciones.SeparacionIndemnizacion != null)
                                    {
                                        xmlWriter.WriteStartElement("nomina12:SeparacionIndemnizacion");

                                        xmlWriter.WriteStartAttribute("TotalPagado");
                                        xmlWriter.WriteString(nomina.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("NumAñosServicio");
                                        // NumAñosServicio uses plain ToString, so an integer value
                                        // such as 12 prints "12" with no decimals.
                                        xmlWriter.WriteString(nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("UltimoSueldoMensOrd");
                                        xmlWriter.WriteString(nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("IngresoAcumulable");
                                        xmlWriter.WriteString(nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("IngresoNoAcumulable");
                                        xmlWriter.WriteString(nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }

                                    xmlWriter.WriteEndElement();
                                }

                                // Escribe las deducciones si es que existen

                                if (nomina.Deducciones != null && nomina.Deducciones.Deducciones.Count > 0)
                                {
                                    // Deducciones is written only when its inner list has entries.
                                    // TotalOtrasDeducciones and TotalImpuestosRetenidos are left
                                    // out at zero.
                                    xmlWriter.WriteStartElement("nomina12:Deducciones");

                                    if (nomina.Deducciones.TotalOtrasDeducciones != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalOtrasDeducciones");
                                        xmlWriter.WriteString(nomina.Deducciones.TotalOtrasDeducciones.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (nomina.Deducciones.TotalImpuestosRetenidos != 0)
                                    {
                                        xmlWriter.WriteStartAttribute("TotalImpuestosRetenidos");
                                        xmlWriter.WriteString(nomina.Deducciones.TotalImpuestosRetenidos.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();
                                    }


                                    foreach (DeduccionEntity deduccion in nomina.Deducciones.Deducciones)
                                    {
                                        // Each Deduccion always carries TipoDeduccion, Clave,
                                        // Concepto and Importe, the last in the concept format.
                                        xmlWriter.WriteStartElement("nomina12:Deduccion");

                                        xmlWriter.WriteStartAttribute("TipoDeduccion");
                                        xmlWriter.WriteString(deduccion.TipoDeduccion.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Clave");
                                        xmlWriter.WriteString(deduccion.Clave);
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Concepto");
                                        xmlWriter.WriteString(deduccion.Concepto);
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Importe");
                                        xmlWriter.WriteString(deduccion.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }

                                    xmlWriter.WriteEndElement();
                                }

                                // Escribe los otros pagos si es que existen
                                if (nomina.OtrosPagos != null && nomina.OtrosPagos.Count > 0)
                                {
                                    // Each OtroPago calls ToString on TipoOtroPago, Clave and
                                    // Concepto, so all three must be non-null. Importe is always
                                    // written in the concept format.
                                    xmlWriter.WriteStartElement("nomina12:OtrosPagos");

                                    foreach (OtroPagoEntity pago in nomina.OtrosPagos)
                                    {
                                        xmlWriter.WriteStartElement("nomina12:OtroPago");

                                        xmlWriter.WriteStartAttribute("TipoOtroPago");
                                        xmlWriter.WriteString(pago.TipoOtroPago.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Clave");
                                        xmlWriter.WriteString(pago.Clave.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Concepto");
                                        xmlWriter.WriteString(pago.Concepto.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Importe");
                                        xmlWriter.WriteString(pago.Importe.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        if (pago.SubsidioAlEmpleo != null)
                                        {
                                            // SubsidioAlEmpleo and CompensacionSaldosAFavor nest
                                            // inside their OtroPago when non-null. The Año value
                                            // uses plain ToString.
                                            xmlWriter.WriteStartElement("nomina12:SubsidioAlEmpleo");

                                            xmlWriter.WriteStartAttribute("SubsidioCausado");
                                            xmlWriter.WriteString(pago.SubsidioAlEmpleo.SubsidioCausado.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteEndElement();
                                        }

                                        if (pago.CompensacionSaldosAFavor != null)
                                        {
                                            xmlWriter.WriteStartElement("nomina12:CompensacionSaldosAFavor");

                                            xmlWriter.WriteStartAttribute("SaldoAFavor");
                                            xmlWriter.WriteString(pago.CompensacionSaldosAFavor.SaldoAFavor.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("Año");
                                            xmlWriter.WriteString(pago.CompensacionSaldosAFavor.Año.ToString().Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("RemanenteSalFav");
                                            xmlWriter.WriteString(pago.CompensacionSaldosAFavor.RemanenteSalFav.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteEndElement();
                                        }
                                        xmlWriter.WriteEndElement();
                                    }
                                    xmlWriter.WriteEndElement();
                                }

                                // Escribe las incapacidades si es que existen

                                if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                                {
                                    // Incapacidades is written only for a non-empty list. Within
                                    // each entry, ImporteMonetario is left out when zero.
                                    xmlWriter.WriteStartElement("nomina12:Incapacidades");

                                    foreach (IncapacidadEntity incapacidad in nomina.Incapacidades)
                                    {
                                        xmlWriter.WriteStartElement("nomina12:Incapacidad");

                                        xmlWriter.WriteStartAttribute("DiasIncapacidad");
                                        xmlWriter.WriteString(incapacidad.DiasIncapacidad.ToString().Replace(",", ""));
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("TipoIncapacidad");
                                        xmlWriter.WriteString(incapacidad.TipoIncapacidad.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        if (incapacidad.ImporteMonetario != decimal.Zero)
                                        {
                                            xmlWriter.WriteStartAttribute("ImporteMonetario");
                                            xmlWriter.WriteString(incapacidad.ImporteMonetario.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        xmlWriter.WriteEndElement();
                                    }

                                    xmlWriter.WriteEndElement();
                                }

                                // This closes one Nomina. Its children always follow the order
                                // Emisor, Receptor, Percepciones, Deducciones, OtrosPagos,
                                // Incapacidades.
                                xmlWriter.WriteEndElement();
                            }

                        }
                        #endregion

                        #region cfdi:Complemento - notariospublicos
                        if (comprobante.Complemento.NotariosPublicos != null)
                        {
                            CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity notariospublicos = comprobante.Complemento.NotariosPublicos;
                            // The notarios complement needs a trimmed, non-null Version. Its
                            // children are written in the order DescInmuebles, DatosOperacion,
                            // DatosNotario, DatosEnajenante, DatosAdquiriente.
                            xmlWriter.WriteStartElement("notariospublicos:NotariosPublicos");

                            xmlWriter.WriteStartAttribute("Version");
                            xmlWriter.WriteString(notariospublicos.Version.Trim());
                            xmlWriter.WriteEndAttribute();

                            // The DescInmuebles wrapper is always written inside the notarios
                            // complement, even when the list is null or empty. In that case it is
                            // written as an empty element.
                            xmlWriter.WriteStartElement("notariospublicos:DescInmuebles");
                            if (notariospublicos.DescInmuebles != null && notariospublicos.DescInmuebles.Count > 0)
                            {
                                foreach (CFDLib.Entities.NotariosPublicosEntity.DescInmueble inmueble in notariospublicos.DescInmuebles)
                                {
                                    // Every DescInmueble attribute is optional and is trimmed only
                                    // after the null or empty test, so null fields are simply left
                                    // out.
                                    xmlWriter.WriteStartElement("notariospublicos:DescInmueble");

                                    if (!string.IsNullOrEmpty(inmueble.TipoInmueble))
                                    {
                                        xmlWriter.WriteStartAttribute("TipoInmueble");
                                        xmlWriter.WriteString(inmueble.TipoInmueble.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Calle))
                                    {
                                        xmlWriter.WriteStartAttribute("Calle");
                                        xmlWriter.WriteString(inmueble.Calle.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.NoExterior))
                                    {
                                        xmlWriter.WriteStartAttribute("NoExterior");
                                        xmlWriter.WriteString(inmueble.NoExterior.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.NoInterior))
                                    {
                                        xmlWriter.WriteStartAttribute("NoInterior");
                                        xmlWriter.WriteString(inmueble.NoInterior.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Colonia))
                                    {
                                        xmlWriter.WriteStartAttribute("Colonia");
                                        xmlWriter.WriteString(inmueble.Colonia.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Localidad))
                                    {
                                        xmlWriter.WriteStartAttribute("Localidad");
                                        xmlWriter.WriteString(inmueble.Localidad.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Referencia))
                                    {
                                        xmlWriter.WriteStartAttribute("Referencia");
                                        xmlWriter.WriteString(inmueble.Referencia.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Municipio))
                                    {
                                        xmlWriter.WriteStartAttribute("Municipio");
                                        xmlWriter.WriteString(inmueble.Municipio.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Estado))
                                    {
                                        xmlWriter.WriteStartAttribute("Estado");
                                        xmlWriter.WriteString(inmueble.Estado.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.Pais))
                                    {
                                        xmlWriter.WriteStartAttribute("Pais");
                                        xmlWriter.WriteString(inmueble.Pais.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(inmueble.CodigoPostal))
                                    {
                                        xmlWriter.WriteStartAttribute("CodigoPostal");
                                        xmlWriter.WriteString(inmueble.CodigoPostal.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                            }
                            xmlWriter.WriteEndElement();

                            if (notariospublicos.DatosOeracion != null)
                            {
                                // The DatosOeracion property feeds an element named
                                // DatosOperacion. FechaInstNotarial, MontoOperacion, Subtotal and
                                // IVA are always written, the amounts in the concept format.
                                xmlWriter.WriteStartElement("notariospublicos:DatosOperacion");

                                // Convert.ToString turns a null object into an empty string, so a
                                // missing NumInstrumentoNotarial leaves the attribute out instead
                                // of throwing.
                                if (!string.IsNullOrEmpty(Convert.ToString(notariospublicos.DatosOeracion.NumInstrumentoNotarial)))
                                {
                                    xmlWriter.WriteStartAttribute("NumInstrumentoNotarial");
                                    xmlWriter.WriteString(Convert.ToString(notariospublicos.DatosOeracion.NumInstrumentoNotarial));
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteStartAttribute("FechaInstNotarial");
                                xmlWriter.WriteString(notariospublicos.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("MontoOperacion");
                                xmlWriter.WriteString(notariospublicos.DatosOeracion.MontoOperacion.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("Subtotal");
                                xmlWriter.WriteString(notariospublicos.DatosOeracion.Subtotal.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("IVA");
                                xmlWriter.WriteString(notariospublicos.DatosOeracion.IVA.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteEndElement();
                            }

                            if (notariospublicos.DatosNotario != null)
                            {
                                // In DatosNotario every attribute is optional. NumNotaria passes
                                // through Convert.ToString, with the same null-to-empty behaviour
                                // as NumInstrumentoNotarial.
                                xmlWriter.WriteStartElement("notariospublicos:DatosNotario");
                                if (!string.IsNullOrEmpty(notariospublicos.DatosNotario.CURP))
                                {
                                    xmlWriter.WriteStartAttribute("CURP");
                                    xmlWriter.WriteString(notariospublicos.DatosNotario.CURP);
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(Convert.ToString(notariospublicos.DatosNotario.NumNotaria)))
                                {
                                    xmlWriter.WriteStartAttribute("NumNotaria");
                                    xmlWriter.WriteString(Convert.ToString(notariospublicos.DatosNotario.NumNotaria));
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(notariospublicos.DatosNotario.EntidadFederativa))
                                {
                                    xmlWriter.WriteStartAttribute("EntidadFederativa");
                                    xmlWriter.WriteString(notariospublicos.DatosNotario.EntidadFederativa);
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(notariospublicos.DatosNotario.Adscripcion))
                                {
                                    xmlWriter.WriteStartAttribute("Adscripcion");
                                    xmlWriter.WriteString(notariospublicos.DatosNotario.Adscripcion);
                                    xmlWriter.WriteEndAttribute();
                                }
                                xmlWriter.WriteEndElement();
                            }

                            if (notariospublicos.DatosEnajenante != null)
                            {
                                xmlWriter.WriteStartElement("notariospublicos:DatosEnajenante");

                                // In DatosEnajenante, CoproSocConyugalE is always present and
                                // falls back to the literal "No" when empty. DatosAdquiriente
                                // further down leaves the same attribute out instead.
                                xmlWriter.WriteStartAttribute("CoproSocConyugalE");
                                if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.CoproSocConyugalE))
                                {
                                    xmlWriter.WriteString(notariospublicos.DatosEnajenante.CoproSocConyugalE);
                                }
                                else
                                {
                                    xmlWriter.WriteString("No");
                                }
                                xmlWriter.WriteEndAttribute();

                                if (notariospublicos.DatosEnajenante.DatosUnEnajenante != null)
                                {
                                    // DatosUnEnajenante is a single optional child, and each of
                                    // its name, RFC and CURP attributes is left out when empty.
                                    xmlWriter.WriteStartElement("notariospublicos:DatosUnEnajenante");

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.DatosUnEnajenante.Nombre))
                                    {
                                        xmlWriter.WriteStartAttribute("Nombre");
                                        xmlWriter.WriteString(notariospublicos.DatosEnajenante.DatosUnEnajenante.Nombre);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                    {
                                        xmlWriter.WriteStartAttribute("ApellidoPaterno");
                                        xmlWriter.WriteString(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                    {
                                        xmlWriter.WriteStartAttribute("ApellidoMaterno");
                                        xmlWriter.WriteString(notariospublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.DatosUnEnajenante.RFC))
                                    {
                                        xmlWriter.WriteStartAttribute("RFC");
                                        xmlWriter.WriteString(notariospublicos.DatosEnajenante.DatosUnEnajenante.RFC);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosEnajenante.DatosUnEnajenante.CURP))
                                    {
                                        xmlWriter.WriteStartAttribute("CURP");
                                        xmlWriter.WriteString(notariospublicos.DatosEnajenante.DatosUnEnajenante.CURP);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteEndElement();
                                }

                                if (notariospublicos.DatosEnajenante.DatosEnajenanteCopSC != null && notariospublicos.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                                {
                                    // The DatosEnajenantesCopSC wrapper holds one
                                    // DatosEnajenanteCopSC per entry. Porcentaje is written in the
                                    // concept format.
                                    xmlWriter.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");
                                    foreach (CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC enajenanteSC in notariospublicos.DatosEnajenante.DatosEnajenanteCopSC)
                                    {
                                        xmlWriter.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");

                                        if (!string.IsNullOrEmpty(enajenanteSC.Nombre))
                                        {
                                            xmlWriter.WriteStartAttribute("Nombre");
                                            xmlWriter.WriteString(enajenanteSC.Nombre);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(enajenanteSC.ApellidoPaterno))
                                        {
                                            xmlWriter.WriteStartAttribute("ApellidoPaterno");
                                            xmlWriter.WriteString(enajenanteSC.ApellidoPaterno);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(enajenanteSC.ApellidoMaterno))
                                        {
                                            xmlWriter.WriteStartAttribute("ApellidoMaterno");
                                            xmlWriter.WriteString(enajenanteSC.ApellidoMaterno);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(enajenanteSC.RFC))
                                        {
                                            xmlWriter.WriteStartAttribute("RFC");
                                            xmlWriter.WriteString(enajenanteSC.RFC);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(enajenanteSC.CURP))
                                        {
                                            xmlWriter.WriteStartAttribute("CURP");
                                            xmlWriter.WriteString(enajenanteSC.CURP);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(enajenanteSC.Porcentaje.ToString(formatoDosDecimalesConcepto).Replace(",", "")))
                                        {
                                            xmlWriter.WriteStartAttribute("Porcentaje");
                                            xmlWriter.WriteString(enajenanteSC.Porcentaje.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        xmlWriter.WriteEndElement();
                                    }
                                    xmlWriter.WriteEndElement();
                                }

                                xmlWriter.WriteEndElement();
                            }

                            if (notariospublicos.DatosAdquiriente != null)
                            {
                                // DatosAdquiriente follows the enajenante layout, except that an
                                // empty CoproSocConyugalE is left out rather than defaulted.
                                xmlWriter.WriteStartElement("notariospublicos:DatosAdquiriente");
                                if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.CoproSocConyugalE))
                                {
                                    xmlWriter.WriteStartAttribute("CoproSocConyugalE");
                                    xmlWriter.WriteString(notariospublicos.DatosAdquiriente.CoproSocConyugalE);
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (notariospublicos.DatosAdquiriente.DatosUnAdquiriente != null)
                                {
                                    xmlWriter.WriteStartElement("notariospublicos:DatosUnAdquiriente");

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                    {
                                        xmlWriter.WriteStartAttribute("Nombre");
                                        xmlWriter.WriteString(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                    {
                                        xmlWriter.WriteStartAttribute("ApellidoPaterno");
                                        xmlWriter.WriteString(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                    {
                                        xmlWriter.WriteStartAttribute("ApellidoMaterno");
                                        xmlWriter.WriteString(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                    {
                                        xmlWriter.WriteStartAttribute("RFC");
                                        xmlWriter.WriteString(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                        xmlWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                    {
                                        xmlWriter.WriteStartAttribute("CURP");
                                        xmlWriter.WriteString(notariospublicos.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                                if (notariospublicos.DatosAdquiriente.DatosAdquirientesCopSC != null && notariospublicos.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                                {
                                    // The DatosAdquirientesCopSC wrapper holds one
                                    // DatosAdquirienteCopSC per entry, with Porcentaje in the
                                    // concept format.
                                    xmlWriter.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");
                                    foreach (CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC adquirienteSC in notariospublicos.DatosAdquiriente.DatosAdquirientesCopSC)
                                    {
                                        xmlWriter.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");

                                        if (!string.IsNullOrEmpty(adquirienteSC.Nombre))
                                        {
                                            xmlWriter.WriteStartAttribute("Nombre");
                                            xmlWriter.WriteString(adquirienteSC.Nombre);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(adquirienteSC.ApellidoPaterno))
                                        {
                                            xmlWriter.WriteStartAttribute("ApellidoPaterno");
                                            xmlWriter.WriteString(adquirienteSC.ApellidoPaterno);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(adquirienteSC.ApellidoMaterno))
                                        {
                                            xmlWriter.WriteStartAttribute("ApellidoMaterno");
                                            xmlWriter.WriteString(adquirienteSC.ApellidoMaterno);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(adquirienteSC.RFC))
                                        {
                                            xmlWriter.WriteStartAttribute("RFC");
                                            xmlWriter.WriteString(adquirienteSC.RFC);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(adquirienteSC.CURP))
                                        {
                                            xmlWriter.WriteStartAttribute("CURP");
                                            xmlWriter.WriteString(adquirienteSC.CURP);
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(adquirienteSC.Porcentaje.ToString(formatoDosDecimalesConcepto).Replace(",", "")))
                                        {
                                            xmlWriter.WriteStartAttribute("Porcentaje");
                                            xmlWriter.WriteString(adquirienteSC.Porcentaje.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        xmlWriter.WriteEndElement();
                                    }
                                    xmlWriter.WriteEndElement();
                                }
                                xmlWriter.WriteEndElement();
                            }

                            // This closes notariospublicos:NotariosPublicos after all its optional
                            // sections.
                            xmlWriter.WriteEndElement();

                        }
                        #endregion

                        #region cfdi:Complemento - vehiculousado
                        if (comprobante.Complemento.VehiculoUsado != null)
                        {
                            VehiculoUsadoEntity vehiculousado = comprobante.Complemento.VehiculoUsado;
                            // VehiculoUsado uses lower camel case attribute names. The two montos
                            // and valor use the concept format, and claveVehicular, marca, tipo
                            // and modelo are written untrimmed without a check.
                            xmlWriter.WriteStartElement("vehiculousado:VehiculoUsado");

                            xmlWriter.WriteStartAttribute("Version");
                            xmlWriter.WriteString(vehiculousado.Version.Trim());
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("montoAdquisicion");
                            xmlWriter.WriteString(vehiculousado.MontoAdquisicion.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("montoEnajenacion");
                            xmlWriter.WriteString(vehiculousado.MontoEnajenacion.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("claveVehicular");
                            xmlWriter.WriteString(vehiculousado.ClaveVehicular);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("marca");
                            xmlWriter.WriteString(vehiculousado.Marca);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("tipo");
                            xmlWriter.WriteString(vehiculousado.Tipo);
                            xmlWriter.WriteEndAttribute();

                            xmlWriter.WriteStartAttribute("modelo");
                            xmlWriter.WriteString(vehiculousado.Modelo);
                            xmlWriter.WriteEndAttribute();

                            // numeroMotor, numeroSerie and NIV are each optional and left out when
                            // empty.
                            if (!string.IsNullOrEmpty(vehiculousado.NumeroMotor))
                            {
                                xmlWriter.WriteStartAttribute("numeroMotor");
                                xmlWriter.WriteString(vehiculousado.NumeroMotor);
                                xmlWriter.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(vehiculousado.NumeroSerie))
                            {
                                xmlWriter.WriteStartAttribute("numeroSerie");
                                xmlWriter.WriteString(vehiculousado.NumeroSerie);
                                xmlWriter.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(vehiculousado.NIV))
                            {
                                xmlWriter.WriteStartAttribute("NIV");
                                xmlWriter.WriteString(vehiculousado.NIV);
                                xmlWriter.WriteEndAttribute();
                            }

                            xmlWriter.WriteStartAttribute("valor");
                            xmlWriter.WriteString(vehiculousado.Valor.ToString(formatoDosDecimalesConcepto).Replace(",", ""));
                            xmlWriter.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(vehiculousado.AduanaNumero))
                            {
                                // The customs child appears only when AduanaNumero is non-empty.
                                // Once it is open, fecha is always written from AduanaFecha as
                                // year-month-day, and aduana stays optional.
                                xmlWriter.WriteStartElement("vehiculousado:InformacionAduanera");

                                xmlWriter.WriteStartAttribute("numero");
                                xmlWriter.WriteString(vehiculousado.AduanaNumero);
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("fecha");
                                xmlWriter.WriteString(vehiculousado.AduanaFecha.ToString("yyyy-MM-dd"));
                                xmlWriter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(vehiculousado.Aduana))
                                {
                                    xmlWriter.WriteStartAttribute("aduana");
                                    xmlWriter.WriteString(vehiculousado.Aduana);
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }

                            xmlWriter.WriteEndElement();
                        }
                        #endregion

                        #region cfdi:Complemento - parcialesconstruccion
                        if (comprobante.Complemento.ServiciosParciales != null)
                        {
                            foreach (CLS_ServiciosParcialesEntity serviciosConstruccion in comprobante.Complemento.ServiciosParciales)
                            {
                                // One servicioparcial:parcialesconstruccion element is written per
                                // list entry. Version and NumPerLicoAut are required and trimmed.
                                xmlWriter.WriteStartElement("servicioparcial:parcialesconstruccion");

                                xmlWriter.WriteStartAttribute("Version");
                                xmlWriter.WriteString(serviciosConstruccion.Version.Trim());
                                xmlWriter.WriteEndAttribute();

                                xmlWriter.WriteStartAttribute("NumPerLicoAut");
                                xmlWriter.WriteString(serviciosConstruccion.NumPerLicoAut.Trim());
                                xmlWriter.WriteEndAttribute();

                                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                                {
                                    if (serviciosConstruccion.Inmueble != null)
                                    {
                                        // In Inmueble, Calle, Municipio, Estado and CodigoPostal
                                        // are required and trimmed, while the number, colonia,
                                        // localidad and referencia fields are optional.
                                        xmlWriter.WriteStartElement("servicioparcial:Inmueble");

                                        xmlWriter.WriteStartAttribute("Calle");
                                        xmlWriter.WriteString(serviciosConstruccion.Inmueble.Calle.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(serviciosConstruccion.Inmueble.NoExterior))
                                        {
                                            xmlWriter.WriteStartAttribute("NoExterior");
                                            xmlWriter.WriteString(serviciosConstruccion.Inmueble.NoExterior.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(serviciosConstruccion.Inmueble.NoInterior))
                                        {
                                            xmlWriter.WriteStartAttribute("NoInterior");
                                            xmlWriter.WriteString(serviciosConstruccion.Inmueble.NoInterior.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(serviciosConstruccion.Inmueble.Colonia))
                                        {
                                            xmlWriter.WriteStartAttribute("Colonia");
                                            xmlWriter.WriteString(serviciosConstruccion.Inmueble.Colonia.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(serviciosConstruccion.Inmueble.Localidad))
                                        {
                                            xmlWriter.WriteStartAttribute("Localidad");
                                            xmlWriter.WriteString(serviciosConstruccion.Inmueble.Localidad.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(serviciosConstruccion.Inmueble.Referencia))
                                        {
                                            xmlWriter.WriteStartAttribute("Referencia");
                                            xmlWriter.WriteString(serviciosConstruccion.Inmueble.Referencia.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        xmlWriter.WriteStartAttribute("Municipio");
                                        xmlWriter.WriteString(serviciosConstruccion.Inmueble.Municipio.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Estado");
                                        xmlWriter.WriteString(serviciosConstruccion.Inmueble.Estado.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("CodigoPostal");
                                        xmlWriter.WriteString(serviciosConstruccion.Inmueble.CodigoPostal.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                    }
                                }

                                xmlWriter.WriteEndElement();
                            }

                        }
                        #endregion

                        #region cfdi:Complemento - Pagos
                        if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        {
                            // pago20:Pagos is written only for a non-empty Pagos list. Version is
                            // optional.
                            xmlWriter.WriteStartElement("pago20:Pagos");

                            if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                            {
                                xmlWriter.WriteStartAttribute("Version");
                                xmlWriter.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                                xmlWriter.WriteEndAttribute();
                            }

                            #region pago20:Totales 
                            // pago20:Totales is always the first child of pago20:Pagos, so
                            // RecepcionPagos.Totales must be non-null here. Each total below is
                            // left out when zero or negative, and is otherwise passed through
                            // Convert.ToDecimal and written in the concept format.
                            xmlWriter.WriteStartElement("pago20:Totales");

                            #region TotalRetencionesIVA - Totales
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalRetencionesIVA");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIVA).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalRetencionesISR - Totales
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalRetencionesISR");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesISR).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalRetencionesIEPS 
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalRetencionesIEPS");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalRetencionesIEPS).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosBaseIVA16
                            // The base and the tax amount for each IVA rate are separate
                            // attributes. A positive base with a zero tax amount writes only the
                            // base.
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16 > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosBaseIVA16");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA16).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosImpuestoIVA16
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16 > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosImpuestoIVA16");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA16).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosBaseIVA8 
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8 > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosBaseIVA8");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA8).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosImpuestoIVA8
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8 > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosImpuestoIVA8");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA8).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosBaseIVA0
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0 > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosBaseIVA0");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVA0).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosImpuestoIVA0
                            // EscribirTrasladosImpuestoIVA0 scans every payment's tax groups for a
                            // traslado with a zero rate and a "tasa" factor in any letter case.
                            // Finding one forces TotalTrasladosImpuestoIVA0 out even at zero.
                            // Traced: one payment with a Tasa traslado at rate 0 and a total of 0
                            // writes "0.00" under N2; a payment with only 16% traslados and a
                            // total of 0 leaves the attribute out.
                            bool EscribirTrasladosImpuestoIVA0 = false;
                            if (comprobante.Complemento.RecepcionPagos.Pagos != null)
                            {
                                foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                                {
                                    if (pago.Impuestos != null)
                                    {
                                        foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos item in pago.Impuestos)
                                        {
                                            if (item != null && item.Traslados != null && item.Traslados.Count > 0)
                                            {
                                                foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado item2 in item.Traslados)
                                                {
                                                    // TipoFactor must be non-null on every scanned
                                                    // traslado, because ToLower is called on it. The
                                                    // flag is never reset, so one match anywhere is
                                                    // enough.
                                                    if (item2.TasaOCuota == 0 && item2.TipoFactor.ToLower() == "tasa")
                                                    {
                                                        EscribirTrasladosImpuestoIVA0 = true;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0 > 0 || EscribirTrasladosImpuestoIVA0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosImpuestoIVA0");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosImpuestoIVA0).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region TotalTrasladosBaseIVAExento 
                            // TotalTrasladosBaseIVAExento and MontoTotalPagos follow the
                            // positive-only rule, so a zero total leaves its attribute out.
                            if (comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento > 0)
                            {
                                xmlWriter.WriteStartAttribute("TotalTrasladosBaseIVAExento");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.TotalTrasladosBaseIVAExento).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            #region MontoTotalPagos   
                            if (comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos > 0)
                            {
                                xmlWriter.WriteStartAttribute("MontoTotalPagos");
                                xmlWriter.WriteString(Convert.ToDecimal(comprobante.Complemento.RecepcionPagos.Totales.MontoTotalPagos).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();
                            }
                            #endregion

                            xmlWriter.WriteEndElement();
                            #endregion

                            // One pago20:Pago is written per entry, after Totales. Inside it, the
                            // DoctoRelacionado elements come first and the ImpuestosP groups
                            // follow.
                            foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago PagoTmp in comprobante.Complemento.RecepcionPagos.Pagos)
                            {
                                #region  pago20:Pago 
                                xmlWriter.WriteStartElement("pago20:Pago");

                                #region FechaPago
                                // Payment fields are strings. Each attribute is left out when null
                                // or empty, and is otherwise trimmed as given unless it is
                                // reformatted as a number.
                                if (!String.IsNullOrEmpty(PagoTmp.FechaPago))
                                {
                                    xmlWriter.WriteStartAttribute("FechaPago");
                                    xmlWriter.WriteString(PagoTmp.FechaPago.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region FormaDePagoP
                                if (!String.IsNullOrEmpty(PagoTmp.FormaDePagoP))
                                {
                                    xmlWriter.WriteStartAttribute("FormaDePagoP");
                                    xmlWriter.WriteString(PagoTmp.FormaDePagoP.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region MonedaP
                                if (!String.IsNullOrEmpty(PagoTmp.MonedaP))
                                {
                                    xmlWriter.WriteStartAttribute("MonedaP");
                                    xmlWriter.WriteString(PagoTmp.MonedaP.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region TipoCambioP
                                if (!String.IsNullOrEmpty(PagoTmp.TipoCambioP))
                                {
                                    xmlWriter.WriteStartAttribute("TipoCambioP");
                                    // TipoCambioP of exactly "1" or "1.000000" is written as "1".
                                    // Any other text is parsed by Convert.ToDecimal under the
                                    // current culture and rewritten with six decimals, so "17.25"
                                    // becomes "17.250000". Text that does not parse throws
                                    // FormatException.
                                    if (PagoTmp.TipoCambioP == "1.000000" || PagoTmp.TipoCambioP == "1")
                                    {
                                        xmlWriter.WriteString("1");
                                    }
                                    else
                                    {
                                        xmlWriter.WriteString(Convert.ToDecimal(PagoTmp.TipoCambioP).ToString("N6").Replace(",", "").Trim());
                                    }
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region Monto
                                if (!String.IsNullOrEmpty(PagoTmp.Monto))
                                {
                                    xmlWriter.WriteStartAttribute("Monto");
                                    // Monto is parsed from text and reformatted in the concept
                                    // format: with N2, "1000" becomes "1000.00".
                                    xmlWriter.WriteString(Convert.ToDecimal(PagoTmp.Monto).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region NumOperacion
                                if (!String.IsNullOrEmpty(PagoTmp.NumOperacion))
                                {
                                    xmlWriter.WriteStartAttribute("NumOperacion");
                                    xmlWriter.WriteString(PagoTmp.NumOperacion.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion 
                                #region RfcEmisorCtaOrd 
                                if (!String.IsNullOrEmpty(PagoTmp.RfcEmisorCtaOrd))
                                {
                                    xmlWriter.WriteStartAttribute("RfcEmisorCtaOrd");
                                    xmlWriter.WriteString(PagoTmp.RfcEmisorCtaOrd.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region NomBancoOrdExt
                                if (!String.IsNullOrEmpty(PagoTmp.NomBancoOrdExt))
                                {
                                    xmlWriter.WriteStartAttribute("NomBancoOrdExt");
                                    xmlWriter.WriteString(PagoTmp.NomBancoOrdExt.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region CtaOrdenante  
                                if (!String.IsNullOrEmpty(PagoTmp.CtaOrdenante))
                                {
                                    xmlWriter.WriteStartAttribute("CtaOrdenante");
                                    xmlWriter.WriteString(PagoTmp.CtaOrdenante.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region RfcEmisorCtaBen 
                                if (!String.IsNullOrEmpty(PagoTmp.RfcEmisorCtaBen))
                                {
                                    xmlWriter.WriteStartAttribute("RfcEmisorCtaBen");
                                    xmlWriter.WriteString(PagoTmp.RfcEmisorCtaBen.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region CtaBeneficiario  
                                if (!String.IsNullOrEmpty(PagoTmp.CtaBeneficiario))
                                {
                                    xmlWriter.WriteStartAttribute("CtaBeneficiario");
                                    xmlWriter.WriteString(PagoTmp.CtaBeneficiario.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region TipoCadPago  
                                if (!String.IsNullOrEmpty(PagoTmp.TipoCadPago))
                                {
                                    xmlWriter.WriteStartAttribute("TipoCadPago");
                                    xmlWriter.WriteString(PagoTmp.TipoCadPago.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region CertPago 
                                if (!String.IsNullOrEmpty(PagoTmp.CertPago))
                                {
                                    xmlWriter.WriteStartAttribute("CertPago");
                                    xmlWriter.WriteString(PagoTmp.CertPago.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region CadPago 
                                if (!String.IsNullOrEmpty(PagoTmp.CadPago))
                                {
                                    xmlWriter.WriteStartAttribute("CadPago");
                                    xmlWriter.WriteString(PagoTmp.CadPago.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion
                                #region SelloPago 
                                if (!String.IsNullOrEmpty(PagoTmp.SelloPago))
                                {
                                    xmlWriter.WriteStartAttribute("SelloPago");
                                    xmlWriter.WriteString(PagoTmp.SelloPago.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                #endregion

                                #region Documentos 
                                if (PagoTmp.Documentos != null)
                                {
                                    // Each related document becomes a pago20:DoctoRelacionado. A
                                    // null Documentos list adds none.
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado docto in PagoTmp.Documentos)
                                    {
                                        xmlWriter.WriteStartElement("pago20:DoctoRelacionado");

                                        #region IdDocumento
                                        if (!String.IsNullOrEmpty(docto.IdDocumento))
                                        {
                                            xmlWriter.WriteStartAttribute("IdDocumento");
                                            xmlWriter.WriteString(docto.IdDocumento.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region Serie
                                        if (!String.IsNullOrEmpty(docto.Serie))
                                        {
                                            xmlWriter.WriteStartAttribute("Serie");
                                            xmlWriter.WriteString(docto.Serie.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region Folio
                                        if (!String.IsNullOrEmpty(docto.Folio))
                                        {
                                            xmlWriter.WriteStartAttribute("Folio");
                                            xmlWriter.WriteString(docto.Folio.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region MonedaDR
                                        if (!String.IsNullOrEmpty(docto.MonedaDR))
                                        {
                                            xmlWriter.WriteStartAttribute("MonedaDR");
                                            xmlWriter.WriteString(docto.MonedaDR.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region EquivalenciaDR               
                                        // EquivalenciaDR is fed from TipoCambioDR, with the same
                                        // "1" shortcut and six-decimal rewriting as TipoCambioP.
                                        if (!String.IsNullOrEmpty(docto.TipoCambioDR))
                                        {
                                            xmlWriter.WriteStartAttribute("EquivalenciaDR");
                                            if (docto.TipoCambioDR == "1.000000" || docto.TipoCambioDR == "1")
                                            {
                                                xmlWriter.WriteString("1");
                                            }
                                            else
                                            {
                                                xmlWriter.WriteString(Convert.ToDecimal(docto.TipoCambioDR).ToString("N6").Replace(",", "").Trim());
                                            }
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region NumParcialidad
                                        if (!String.IsNullOrEmpty(docto.NumParcialidad))
                                        {
                                            xmlWriter.WriteStartAttribute("NumParcialidad");
                                            xmlWriter.WriteString(docto.NumParcialidad.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region ImpSaldoAnt
                                        if (!String.IsNullOrEmpty(docto.ImpSaldoAnt))
                                        {
                                            xmlWriter.WriteStartAttribute("ImpSaldoAnt");
                                            // ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are
                                            // parsed from strings and written in the concept
                                            // format: with N2, "1500" becomes "1500.00".
                                            xmlWriter.WriteString(Convert.ToDecimal(docto.ImpSaldoAnt).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region ImpPagado                       
                                        if (!String.IsNullOrEmpty(docto.ImpPagado))
                                        {
                                            xmlWriter.WriteStartAttribute("ImpPagado");
                                            xmlWriter.WriteString(Convert.ToDecimal(docto.ImpPagado).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region ImpSaldoInsoluto                   
                                        if (!String.IsNullOrEmpty(docto.ImpSaldoInsoluto))
                                        {
                                            xmlWriter.WriteStartAttribute("ImpSaldoInsoluto");
                                            xmlWriter.WriteString(Convert.ToDecimal(docto.ImpSaldoInsoluto).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion

                                        #region ObjetoImpDR
                                        if (!String.IsNullOrEmpty(docto.ObjetoImpDR))
                                        {
                                            xmlWriter.WriteStartAttribute("ObjetoImpDR");
                                            xmlWriter.WriteString(docto.ObjetoImpDR.ToString().Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion

                                        #region ImpuestosDR
                                        if (docto.ImpuestosDR != null)
                                        {
                                            // ImpuestosDR is written whenever the object is
                                            // non-null, with RetencionesDR before TrasladosDR.
                                            // Each inner list must be non-null when its container
                                            // exists.
                                            xmlWriter.WriteStartElement("pago20:ImpuestosDR");

                                            #region RetencionesDR
                                            if (docto.ImpuestosDR.Retenciones != null && docto.ImpuestosDR.Retenciones.Retencion.Count > 0)
                                            {
                                                xmlWriter.WriteStartElement("pago20:RetencionesDR");

                                                foreach (Retencion item1 in docto.ImpuestosDR.Retenciones.Retencion)
                                                {
                                                    // In RetencionDR, BaseDR and ImporteDR use the
                                                    // concept format, while TasaOCuotaDR uses six
                                                    // decimals.
                                                    xmlWriter.WriteStartElement("pago20:RetencionDR");

                                                    #region BaseDR                            

                                                    if (!String.IsNullOrEmpty(item1.Base.ToString()))
                                                    {
                                                        xmlWriter.WriteStartAttribute("BaseDR");
                                                        xmlWriter.WriteString(Convert.ToDecimal(item1.Base).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region ImpuestoDR
                                                    if (!String.IsNullOrEmpty(item1.Impuesto))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImpuestoDR");
                                                        xmlWriter.WriteString(item1.Impuesto.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TipoFactorDR
                                                    if (!String.IsNullOrEmpty(item1.TipoFactor))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TipoFactorDR");
                                                        xmlWriter.WriteString(item1.TipoFactor.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TasaOCuotaDR
                                                    if (!String.IsNullOrEmpty(item1.TasaOCuota.ToString()))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TasaOCuotaDR");
                                                        xmlWriter.WriteString(item1.TasaOCuota.ToString("N6").Replace(",", ""));
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region ImporteDR
                                                    if (!String.IsNullOrEmpty(item1.Importe.ToString()))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImporteDR");
                                                        xmlWriter.WriteString(Convert.ToDecimal(item1.Importe).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    xmlWriter.WriteEndElement();
                                                }
                                                xmlWriter.WriteEndElement();
                                            }
                                            #endregion
                                            #region TrasladosDR                 
                                            if (docto.ImpuestosDR.Traslados != null && docto.ImpuestosDR.Traslados.Traslado.Count > 0)
                                            {
                                                xmlWriter.WriteStartElement("pago20:TrasladosDR");

                                                foreach (Traslado item2 in docto.ImpuestosDR.Traslados.Traslado)
                                                {
                                                    xmlWriter.WriteStartElement("pago20:TrasladoDR");
                                                    #region BaseDR
                                                    if (!String.IsNullOrEmpty(item2.Base.ToString()))
                                                    {
                                                        xmlWriter.WriteStartAttribute("BaseDR");
                                                        // TrasladoDR writes BaseDR and ImporteDR with six
                                                        // decimals instead of the concept format, so a base
                                                        // of 1000m becomes "1000.000000".
                                                        xmlWriter.WriteString(Convert.ToDecimal(item2.Base).ToString("N6").Replace(",", "").Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region ImpuestoDR
                                                    if (!String.IsNullOrEmpty(item2.Impuesto))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImpuestoDR");
                                                        xmlWriter.WriteString(item2.Impuesto.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TipoFactorDR
                                                    if (!String.IsNullOrEmpty(item2.TipoFactor))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TipoFactorDR");
                                                        xmlWriter.WriteString(item2.TipoFactor.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TasaOCuotaDR 
                                                    // TasaOCuotaDR is written when positive, or for a
                                                    // "tasa" factor at a zero rate. ImporteDR
                                                    // additionally needs a zero importe in that
                                                    // zero-rate case. An exempt line therefore carries
                                                    // only BaseDR, ImpuestoDR and TipoFactorDR.
                                                    // TipoFactor must be non-null for ToLower.
                                                    if (item2.TasaOCuota > 0 || (item2.TipoFactor.ToLower() == "tasa" && item2.TasaOCuota == 0.0m))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TasaOCuotaDR");
                                                        xmlWriter.WriteString(item2.TasaOCuota.ToString("N6").Replace(",", ""));
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region ImporteDR
                                                    if (item2.Importe > 0 || (item2.TipoFactor.ToLower() == "tasa" && item2.TasaOCuota == 0.0m && item2.Importe == 0.0m))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImporteDR");
                                                        xmlWriter.WriteString(Convert.ToDecimal(item2.Importe).ToString("N6").Replace(",", "").Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    xmlWriter.WriteEndElement();
                                                }
                                                xmlWriter.WriteEndElement();
                                            }
                                            #endregion
                                            xmlWriter.WriteEndElement();
                                        }
                                        #endregion
                                        xmlWriter.WriteEndElement();
                                    }
                                }
                                #endregion

                                #region pago20:ImpuestosP
                                if (PagoTmp.Impuestos != null)
                                {
                                    // One pago20:ImpuestosP is written per non-null entry of
                                    // PagoTmp.Impuestos. Null entries in the list are skipped.
                                    foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos ImpuestosTmp in PagoTmp.Impuestos)
                                    {
                                        if (ImpuestosTmp != null)
                                        {
                                            xmlWriter.WriteStartElement("pago20:ImpuestosP");
                                            #region RetencionesP                                 
                                            if (ImpuestosTmp.Retenciones != null && ImpuestosTmp.Retenciones.Count > 0)
                                            {
                                                xmlWriter.WriteStartElement("pago20:RetencionesP");

                                                foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion item in ImpuestosTmp.Retenciones)
                                                {
                                                    // Each RetencionP always carries ImpuestoP
                                                    // (required, trimmed) and ImporteP in the concept
                                                    // format.
                                                    xmlWriter.WriteStartElement("pago20:RetencionP");
                                                    #region ImpuestoP 
                                                    xmlWriter.WriteStartAttribute("ImpuestoP");
                                                    xmlWriter.WriteString(item.Impuesto.Trim());
                                                    xmlWriter.WriteEndAttribute();
                                                    #endregion
                                                    #region ImporteP 
                                                    xmlWriter.WriteStartAttribute("ImporteP");
                                                    xmlWriter.WriteString(Convert.ToDecimal(item.Importe).ToString(formatoDosDecimalesConcepto).Replace(",", "").Trim());
                                                    xmlWriter.WriteEndAttribute();
                                                    #endregion

                                                    xmlWriter.WriteEndElement();
                                                }
                                                xmlWriter.WriteEndElement();
                                            }
                                            #endregion
                                            #region TrasladosP
                                            if (ImpuestosTmp.Traslados != null && ImpuestosTmp.Traslados.Count > 0)
                                            {
                                                xmlWriter.WriteStartElement("pago20:TrasladosP");

                                                foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado item in ImpuestosTmp.Traslados)
                                                {
                                                    xmlWriter.WriteStartElement("pago20:TrasladoP");
                                                    #region BaseP
                                                    // BaseP always uses six decimals. TasaOCuotaP and
                                                    // ImporteP follow the same
                                                    // positive-or-zero-rate-tasa rule as the
                                                    // document-level traslados, also with six decimals.
                                                    xmlWriter.WriteStartAttribute("BaseP");
                                                    xmlWriter.WriteString(Convert.ToDecimal(item.Base).ToString("N6").Replace(",", "").Trim());
                                                    xmlWriter.WriteEndAttribute();
                                                    #endregion
                                                    #region ImpuestoP 
                                                    if (!String.IsNullOrEmpty(item.Impuesto))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImpuestoP");
                                                        xmlWriter.WriteString(item.Impuesto.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TipoFactorP
                                                    if (!String.IsNullOrEmpty(item.TipoFactor))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TipoFactorP");
                                                        xmlWriter.WriteString(item.TipoFactor.Trim());
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region TasaOCuotaP
                                                    if (item.TasaOCuota > 0 || (item.TipoFactor.ToLower() == "tasa" && item.TasaOCuota == 0.0m))
                                                    {
                                                        xmlWriter.WriteStartAttribute("TasaOCuotaP");
                                                        xmlWriter.WriteString(Convert.ToDecimal(item.TasaOCuota).ToString("N6").Replace(",", "").Trim());     //Limitar a 6 decimales en pago
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion
                                                    #region ImporteP =6
                                                    if (item.Importe > 0 || (item.TipoFactor.ToLower() == "tasa" && item.TasaOCuota == 0.0m && item.Importe == 0.0m))
                                                    {
                                                        xmlWriter.WriteStartAttribute("ImporteP");
                                                        xmlWriter.WriteString(Convert.ToDecimal(item.Importe).ToString("N6").Replace(",", "").Trim());      // Limitar a 6 decimales en pago                                                    
                                                        xmlWriter.WriteEndAttribute();
                                                    }
                                                    #endregion

                                                    xmlWriter.WriteEndElement();
                                                }
                                                xmlWriter.WriteEndElement();
                                            }
                                            #endregion
                                            xmlWriter.WriteEndElement();
                                        }
                                    }
                                }
                                #endregion

                                xmlWriter.WriteEndElement();
                            }
                            #endregion

                            // This closes pago20:Pagos after the last Pago.
                            xmlWriter.WriteEndElement();
                        }
                        #endregion

                        #region  COMPLEMENTO - COMERCIOEXTERIOR
                        if (comprobante.Complemento.ComercioExterior != null)
                        {
                            foreach (CLS_ComercioExteriorEntity ce in comprobante.Complemento.ComercioExterior)
                            {
                                // One cce20:ComercioExterior is written per list entry. Version is
                                // required, and the other header attributes are optional.
                                xmlWriter.WriteStartElement("cce20:ComercioExterior");
                                // atributos del comprobante 
                                xmlWriter.WriteStartAttribute("Version");
                                xmlWriter.WriteString(ce.Version.Trim());
                                xmlWriter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(ce.MotivoTraslado))
                                {
                                    xmlWriter.WriteStartAttribute("MotivoTraslado");
                                    xmlWriter.WriteString(ce.MotivoTraslado.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.ClaveDePedimento))
                                {
                                    xmlWriter.WriteStartAttribute("ClaveDePedimento");
                                    xmlWriter.WriteString(ce.ClaveDePedimento.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (ce.CertificadoOrigen != null)
                                {
                                    xmlWriter.WriteStartAttribute("CertificadoOrigen");
                                    // CertificadoOrigen is written through ToString whenever it is
                                    // non-null.
                                    xmlWriter.WriteString(ce.CertificadoOrigen.ToString());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumCertificadoOrigen))
                                {
                                    xmlWriter.WriteStartAttribute("NumCertificadoOrigen");
                                    xmlWriter.WriteString(ce.NumCertificadoOrigen.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(ce.NumeroExportadorConfiable))
                                {
                                    xmlWriter.WriteStartAttribute("NumeroExportadorConfiable");
                                    xmlWriter.WriteString(ce.NumeroExportadorConfiable.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }


                                if (!string.IsNullOrEmpty(ce.Incoterm))
                                {
                                    xmlWriter.WriteStartAttribute("Incoterm");
                                    xmlWriter.WriteString(ce.Incoterm.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }


                                if (!string.IsNullOrEmpty(ce.Observaciones))
                                {
                                    xmlWriter.WriteStartAttribute("Observaciones");
                                    xmlWriter.WriteString(ce.Observaciones.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }


                                // TipoCambioUSD uses plain ToString and is left out at zero.
                                // TotalUSD is always written with a fixed N2, so 1234.5m prints
                                // "1234.50".
                                if (ce.TipoCambioUSD != 0)
                                {
                                    xmlWriter.WriteStartAttribute("TipoCambioUSD");
                                    xmlWriter.WriteString(ce.TipoCambioUSD.ToString().Replace(",", ""));
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteStartAttribute("TotalUSD");
                                xmlWriter.WriteString(ce.TotalUSD.ToString("N2").Replace(",", "").Trim());
                                xmlWriter.WriteEndAttribute();


                                if (ce.Emisor != null)
                                {
                                    xmlWriter.WriteStartElement("cce20:Emisor");

                                    // In the foreign-trade Emisor, Domicilio must be non-null. The
                                    // address is written when Calle differs from the empty string,
                                    // and Estado, Pais and CodigoPostal are then required and
                                    // trimmed.
                                    if (!string.IsNullOrEmpty(ce.Emisor.Curp))
                                    {
                                        xmlWriter.WriteStartAttribute("Curp");
                                        xmlWriter.WriteString(ce.Emisor.Curp.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    if (ce.Emisor.Domicilio.Calle != "")
                                    {
                                        xmlWriter.WriteStartElement("cce20:Domicilio");

                                        xmlWriter.WriteStartAttribute("Calle");
                                        xmlWriter.WriteString(ce.Emisor.Domicilio.Calle.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroExterior))
                                        {
                                            xmlWriter.WriteStartAttribute("NumeroExterior");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.NumeroExterior.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.NumeroInterior))
                                        {
                                            xmlWriter.WriteStartAttribute("NumeroInterior");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.NumeroInterior.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Colonia))
                                        {
                                            xmlWriter.WriteStartAttribute("Colonia");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.Colonia.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Localidad))
                                        {
                                            xmlWriter.WriteStartAttribute("Localidad");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.Localidad.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Referencia))
                                        {
                                            xmlWriter.WriteStartAttribute("Referencia");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.Referencia.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Emisor.Domicilio.Municipio))
                                        {
                                            xmlWriter.WriteStartAttribute("Municipio");
                                            xmlWriter.WriteString(ce.Emisor.Domicilio.Municipio.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        xmlWriter.WriteStartAttribute("Estado");
                                        xmlWriter.WriteString(ce.Emisor.Domicilio.Estado.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("Pais");
                                        xmlWriter.WriteString(ce.Emisor.Domicilio.Pais.Trim());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteStartAttribute("CodigoPostal");
                                        xmlWriter.WriteString(ce.Emisor.Domicilio.CodigoPostal.Trim());
                                        xmlWriter.WriteEndAttribute();
                                        xmlWriter.WriteEndElement();
                                    }
                                    xmlWriter.WriteEndElement();
                                }


                                // Propietario needs a non-null object whose NumRegIdTrib differs
                                // from "". ResidenciaFiscal is then required.
                                if (ce.Propietario != null && ce.Propietario.PropietarioNumRegIdTrib != "")
                                {
                                    xmlWriter.WriteStartElement("cce20:Propietario");

                                    xmlWriter.WriteStartAttribute("NumRegIdTrib");
                                    xmlWriter.WriteString(ce.Propietario.PropietarioNumRegIdTrib.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteStartAttribute("ResidenciaFiscal");
                                    xmlWriter.WriteString(ce.Propietario.ResidenciaFiscal.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    xmlWriter.WriteEndElement();
                                }

                                if (ce.Receptor != null)
                                {
                                    // Receptor opens when NumRegIdTrib or Domicilio.Calle differs
                                    // from "", so Domicilio must be non-null here. Its address
                                    // follows the same required and optional split as the Emisor
                                    // address.
                                    if (ce.Receptor.NumRegIdTrib != "" || ce.Receptor.Domicilio.Calle != "")
                                    {
                                        xmlWriter.WriteStartElement("cce20:Receptor");

                                        if (!string.IsNullOrEmpty(ce.Receptor.NumRegIdTrib))
                                        {
                                            xmlWriter.WriteStartAttribute("NumRegIdTrib");
                                            xmlWriter.WriteString(ce.Receptor.NumRegIdTrib.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (ce.Receptor.Domicilio.Calle != "")
                                        {
                                            xmlWriter.WriteStartElement("cce20:Domicilio");

                                            xmlWriter.WriteStartAttribute("Calle");
                                            xmlWriter.WriteString(ce.Receptor.Domicilio.Calle.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroExterior))
                                            {
                                                xmlWriter.WriteStartAttribute("NumeroExterior");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.NumeroExterior.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.NumeroInterior))
                                            {
                                                xmlWriter.WriteStartAttribute("NumeroInterior");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.NumeroInterior.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Colonia))
                                            {
                                                xmlWriter.WriteStartAttribute("Colonia");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.Colonia.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Localidad))
                                            {
                                                xmlWriter.WriteStartAttribute("Localidad");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.Localidad.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Referencia))
                                            {
                                                xmlWriter.WriteStartAttribute("Referencia");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.Referencia.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Receptor.Domicilio.Municipio))
                                            {
                                                xmlWriter.WriteStartAttribute("Municipio");
                                                xmlWriter.WriteString(ce.Receptor.Domicilio.Municipio.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            xmlWriter.WriteStartAttribute("Estado");
                                            xmlWriter.WriteString(ce.Receptor.Domicilio.Estado.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("Pais");
                                            xmlWriter.WriteString(ce.Receptor.Domicilio.Pais.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("CodigoPostal");
                                            xmlWriter.WriteString(ce.Receptor.Domicilio.CodigoPostal.Trim());
                                            xmlWriter.WriteEndAttribute();
                                            xmlWriter.WriteEndElement();
                                        }
                                        xmlWriter.WriteEndElement();
                                    }
                                }

                                if (ce.Destinatario != null)
                                {
                                    // Destinatario opens when any of the listed fields differs
                                    // from "". Inside it, NumRegIdTrib, Nombre and a Domicilio
                                    // with the usual required Estado, Pais and CodigoPostal are
                                    // written.
                                    if (ce.Destinatario.NumRegIdTrib != "" || ce.Destinatario.Rfc != "" || ce.Destinatario.Curp != "" || ce.Destinatario.Nombre != "" || ce.Destinatario.Domicilio.Calle != "")
                                    {
                                        xmlWriter.WriteStartElement("cce20:Destinatario");

                                        if (!string.IsNullOrEmpty(ce.Destinatario.NumRegIdTrib))
                                        {
                                            xmlWriter.WriteStartAttribute("NumRegIdTrib");
                                            xmlWriter.WriteString(ce.Destinatario.NumRegIdTrib.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(ce.Destinatario.Nombre))
                                        {
                                            xmlWriter.WriteStartAttribute("Nombre");
                                            xmlWriter.WriteString(ce.Destinatario.Nombre.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }

                                        if (ce.Destinatario.Domicilio.Calle != "")
                                        {
                                            xmlWriter.WriteStartElement("cce20:Domicilio");

                                            xmlWriter.WriteStartAttribute("Calle");
                                            xmlWriter.WriteString(ce.Destinatario.Domicilio.Calle.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroExterior))
                                            {
                                                xmlWriter.WriteStartAttribute("NumeroExterior");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.NumeroExterior.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.NumeroInterior))
                                            {
                                                xmlWriter.WriteStartAttribute("NumeroInterior");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.NumeroInterior.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Colonia))
                                            {
                                                xmlWriter.WriteStartAttribute("Colonia");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.Colonia.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Localidad))
                                            {
                                                xmlWriter.WriteStartAttribute("Localidad");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.Localidad.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Referencia))
                                            {
                                                xmlWriter.WriteStartAttribute("Referencia");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.Referencia.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ce.Destinatario.Domicilio.Municipio))
                                            {
                                                xmlWriter.WriteStartAttribute("Municipio");
                                                xmlWriter.WriteString(ce.Destinatario.Domicilio.Municipio.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }

                                            xmlWriter.WriteStartAttribute("Estado");
                                            xmlWriter.WriteString(ce.Destinatario.Domicilio.Estado.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("Pais");
                                            xmlWriter.WriteString(ce.Destinatario.Domicilio.Pais.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteStartAttribute("CodigoPostal");
                                            xmlWriter.WriteString(ce.Destinatario.Domicilio.CodigoPostal.Trim());
                                            xmlWriter.WriteEndAttribute();

                                            xmlWriter.WriteEndElement();
                                        }
                                        xmlWriter.WriteEndElement();
                                    }
                                }

                                #region cce20:Mercancias
                                if (ce.Mercancias != null && ce.Mercancias.Count > 0)
                                {
                                    // cce20:Mercancias is written only for a non-empty list, with
                                    // one cce20:Mercancia per entry.
                                    xmlWriter.WriteStartElement("cce20:Mercancias");

                                    foreach (CLS_Mercancia m in ce.Mercancias)
                                    {
                                        #region cce20:Mercancia
                                        xmlWriter.WriteStartElement("cce20:Mercancia");
                                        #region NoIdentificacion

                                        // NoIdentificacion is required and trimmed, and
                                        // FraccionArancelaria and UnidadAduana are optional.
                                        xmlWriter.WriteStartAttribute("NoIdentificacion");
                                        xmlWriter.WriteString(m.NoIdentificacion.Trim());
                                        xmlWriter.WriteEndAttribute();
                                        #endregion
                                        #region FraccionArancelaria
                                        if (!string.IsNullOrEmpty(m.FraccionArancelaria))
                                        {
                                            xmlWriter.WriteStartAttribute("FraccionArancelaria");
                                            xmlWriter.WriteString(m.FraccionArancelaria.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region CantidadAduana
                                        // CantidadAduana and ValorUnitarioAduana use plain
                                        // ToString and are left out at zero. ValorDolares is
                                        // always written with N2.
                                        if (m.CantidadAduana != decimal.Zero)
                                        {
                                            xmlWriter.WriteStartAttribute("CantidadAduana");
                                            xmlWriter.WriteString(m.CantidadAduana.ToString().Replace(",", ""));    // No es requerido el SAT puede tener mas o menos decimales
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region UnidadAduana
                                        if (!string.IsNullOrEmpty(m.UnidadAduana))
                                        {
                                            xmlWriter.WriteStartAttribute("UnidadAduana");
                                            xmlWriter.WriteString(m.UnidadAduana.Trim());
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region ValorUnitarioAduana
                                        if (m.ValorUnitarioAduana != decimal.Zero)
                                        {
                                            xmlWriter.WriteStartAttribute("ValorUnitarioAduana");
                                            xmlWriter.WriteString(m.ValorUnitarioAduana.ToString().Replace(",", "")); // No es requerido el SAT puede tener mas o menos decimales
                                            xmlWriter.WriteEndAttribute();
                                        }
                                        #endregion
                                        #region ValorDolares
                                        xmlWriter.WriteStartAttribute("ValorDolares");
                                        xmlWriter.WriteString(m.ValorDolares.ToString("N2").Replace(",", ""));  //Dos decimales
                                        xmlWriter.WriteEndAttribute();
                                        #endregion

                                        #region cce20:DescripcionesEspecificas
                                        // DescripcionesEspecificas is iterated with no null check,
                                        // so it must be non-null (an empty list is fine). Each
                                        // entry becomes one element with a required Marca.
                                        foreach (CLS_DescripcionEspecifica de in m.DescripcionesEspecificas)
                                        {
                                            xmlWriter.WriteStartElement("cce20:DescripcionesEspecificas");

                                            #region Marca
                                            xmlWriter.WriteStartAttribute("Marca");
                                            xmlWriter.WriteString(de.Marca.Trim());
                                            xmlWriter.WriteEndAttribute();
                                            #endregion

                                            #region Modelo
                                            if (!string.IsNullOrEmpty(de.Modelo))
                                            {
                                                xmlWriter.WriteStartAttribute("Modelo");
                                                xmlWriter.WriteString(de.Modelo.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            #endregion


                                            #region SubModelo
                                            if (!string.IsNullOrEmpty(de.SubModelo))
                                            {
                                                xmlWriter.WriteStartAttribute("SubModelo");
                                                xmlWriter.WriteString(de.SubModelo.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            #endregion

                                            #region NumeroSerie
                                            if (!string.IsNullOrEmpty(de.NumeroSerie))
                                            {
                                                xmlWriter.WriteStartAttribute("NumeroSerie");
                                                xmlWriter.WriteString(de.NumeroSerie.Trim());
                                                xmlWriter.WriteEndAttribute();
                                            }
                                            #endregion

                                            xmlWriter.WriteEndElement();
                                        }
                                        #endregion

                                        xmlWriter.WriteEndElement();
                                        #endregion
                                    }

                                    xmlWriter.WriteEndElement();
                                }
                                #endregion


                                xmlWriter.WriteEndElement();
                                #endregion
                            }

                        }
                        #endregion

                        #region COMPLEMENTO - INE
                        if (comprobante.Complemento.INEConstruccion != null)
                        {
                            foreach (CLS_INEEntity INEIteraccion in comprobante.Complemento.INEConstruccion)
                            {
                                #region INE
                                // One ine:INE is written per list entry. Version and TipoProceso
                                // are required, TipoComite is optional, and IdContabilidad is left
                                // out at zero.
                                xmlWriter.WriteStartElement("ine:INE");

                                xmlWriter.WriteStartAttribute("Version");
                                xmlWriter.WriteString(INEIteraccion.Version.Trim());
                                xmlWriter.WriteEndAttribute();
                                xmlWriter.WriteStartAttribute("TipoProceso");
                                xmlWriter.WriteString(INEIteraccion.TipoProceso.Trim());
                                xmlWriter.WriteEndAttribute();

                                if (!String.IsNullOrEmpty(INEIteraccion.TipoComite))
                                {
                                    xmlWriter.WriteStartAttribute("TipoComite");
                                    xmlWriter.WriteString(INEIteraccion.TipoComite.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }
                                if (INEIteraccion.IdContabilidad != 0)
                                {
                                    xmlWriter.WriteStartAttribute("IdContabilidad");
                                    xmlWriter.WriteString(INEIteraccion.IdContabilidad.ToString());
                                    xmlWriter.WriteEndAttribute();
                                }

                                // The Entidad and Contabilidad lists are iterated directly, so
                                // both must be non-null. Each Contabilidad is written through
                                // plain ToString.
                                foreach (CLS_Entidad entidad in INEIteraccion.Entidad)
                                {
                                    #region Enitdad
                                    xmlWriter.WriteStartElement("ine:Entidad");

                                    xmlWriter.WriteStartAttribute("ClaveEntidad");
                                    xmlWriter.WriteString(entidad.ClaveEntidad.Trim());
                                    xmlWriter.WriteEndAttribute();

                                    if (!String.IsNullOrEmpty(entidad.Ambito))
                                    {
                                        xmlWriter.WriteStartAttribute("Ambito");
                                        xmlWriter.WriteString(entidad.Ambito.Trim());
                                        xmlWriter.WriteEndAttribute();
                                    }

                                    foreach (CLS_Contabilidad contabilidad in entidad.Contabilidad)
                                    {
                                        #region Contabilidad
                                        xmlWriter.WriteStartElement("ine:Contabilidad");

                                        xmlWriter.WriteStartAttribute("IdContabilidad");
                                        xmlWriter.WriteString(contabilidad.IdContabilidad.ToString());
                                        xmlWriter.WriteEndAttribute();

                                        xmlWriter.WriteEndElement();
                                        #endregion
                                    }

                                    xmlWriter.WriteEndElement();
                                    #endregion
                                }

                                xmlWriter.WriteEndElement();
                                #endregion
                            }
                        }
                        #endregion

                        #region COMPLEMENTO - LEYENDASFISC
                        if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                        {
                            // LeyendasFiscales needs a trimmed, non-null version.
                            // disposicionFiscal and norma are null-checked, while textoLeyenda is
                            // trimmed without a check, so it must be non-null.
                            xmlWriter.WriteStartElement("leyendasFisc:LeyendasFiscales");

                            xmlWriter.WriteStartAttribute("version");
                            xmlWriter.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                            xmlWriter.WriteEndAttribute();

                            foreach (CLS_Leyenda item in comprobante.Complemento.LeyendasFiscales.Leyendas)
                            {
                                xmlWriter.WriteStartElement("leyendasFisc:Leyenda");

                                if (item.disposicionFiscal != null && !string.IsNullOrEmpty(item.disposicionFiscal.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("disposicionFiscal");
                                    xmlWriter.WriteString(item.disposicionFiscal.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (item.norma != null && !string.IsNullOrEmpty(item.norma.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("norma");
                                    xmlWriter.WriteString(item.norma.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(item.textoLeyenda.Trim()))
                                {
                                    xmlWriter.WriteStartAttribute("textoLeyenda");
                                    xmlWriter.WriteString(item.textoLeyenda.Trim());
                                    xmlWriter.WriteEndAttribute();
                                }

                                xmlWriter.WriteEndElement();
                            }

                            xmlWriter.WriteEndElement();
                        }
                        #endregion

                        // si tiene complemento de carta porte agregar el nodo
                        GeneraXml_CartaPorte31(xmlWriter, comprobante, configuracion);

                        // GeneraXml_CartaPorte31, called just above with the same writer and
                        // configuration while cfdi:Complemento is still open, places anything it
                        // writes inside this element. This end call closes the complement after
                        // it.
                        xmlWriter.WriteEndElement();
                    }
                }

                // After this call the writer has no open elements left, which completes the
                // document.
                xmlWriter.WriteEndElement(); // termina cfdi:Comprobante

                // Close flushes pending output into memoryStream. MemoryStream.ToArray still
                // returns the contents after the stream is closed, so calling Close before ToArray
                // yields the complete bytes.
                xmlWriter.Close();
                buffer = memoryStream.ToArray(); // Se convierte el MemoryStream a array de bytes 

            }
            catch (Exception ex)
            {
                throw ex;
            }
            // buffer is reached only on success. Any exception from a null required field, an
            // unparsable Convert.ToDecimal input or the carta porte call leaves through the catch
            // to the caller, with no bytes returned.
            return buffer;
        }
        #endregion

    }

}
