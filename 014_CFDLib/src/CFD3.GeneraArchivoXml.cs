/*
 * Serializes an invoice model into the bytes of a CFDI 3.x XML document, using a forward-only
 * XmlTextWriter over an in-memory stream. The single method walks the model in document order: the
 * root with its namespace declarations and schemaLocation list, then Emisor, Receptor, Conceptos
 * with any per-concept complements, the Impuestos element, and finally an optional
 * cfdi:Complemento that holds each complement present. The writer cannot go back, so every
 * namespace and schema pair is settled on the root first, by repeating the presence tests that
 * later decide whether each element is written. Amounts go through one numeric format string built
 * from the decimal count, with fixed formats in some complements. The writer, the stream and that
 * format string are the only state the steps share.
 */
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Serialization;

using System.Text;
using System;
using System.Collections.Generic;
using System.Web.Services;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.NotariosPublicosEntity;
using CFDLib.Entities.Servicios_parciales_construccion;
using CFDLib.Entities.INEConstruccion;
using CFDLib;
using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities.Complementos.RecepcionPagos;

namespace CFDLib
{
public partial class CFD3 {
    
    /// <summary>
    /// Builds the whole CFDI document from the model and returns it as UTF-8 bytes. Nothing is
    /// calculated or signed here. Totals, the seal, the certificate and the dates are written
    /// exactly as the model holds them, so the caller has to fill them in first. Emisor, Receptor,
    /// Conceptos and configuracion must be non-null. Every string that is trimmed without a
    /// preceding empty test is required, and a null there throws NullReferenceException, which
    /// passes through the catch block to the caller.
    /// </summary>
    public byte[] GeneraArchivoXml(CFDLib.Entities.ComprobanteEntity comprobante, short CantidadDecimales, CFDLib.Entities.ConfiguracionEntity configuracion)
    {
        // Declared before the try and assigned only inside it. The catch never reads it, so the
        // writer is used only along the successful path through the try.
        XmlTextWriter xtw;
        // Holds the finished bytes and is assigned only after the writer has been closed. The
        // return after the try-catch can read it because the catch block always rethrows, so the
        // compiler sees it as assigned whenever that return is reached.
        byte[] bts;
        try
        {
            // Standard numeric format with CantidadDecimales places, so 2 gives "N2". "N" rounds
            // to that many places and inserts the current culture's group separators. That is why
            // each use is followed by Replace(",", ""): 1234.5 becomes "1,234.50" and then
            // "1234.50". The result is a plain dot-decimal number only when the thread culture
            // groups with ',' and uses '.' as the decimal separator.
            string CantidadDecimalesFormated = string.Format("N{0}", CantidadDecimales);


            // The whole document is built in memory and nothing goes to disk. The stream grows as
            // the writer flushes into it, so the size of the result depends only on how many
            // concepts and complement entries the model holds.
            MemoryStream ms = new MemoryStream();
            // Encoding.UTF8 emits a byte order mark, so the returned array starts with it. The
            // declaration written by WriteStartDocument follows it and names utf-8 as the
            // encoding.
            xtw = new XmlTextWriter(ms, System.Text.Encoding.UTF8);
            // Writes the XML declaration and must come before any element. XmlTextWriter throws if
            // WriteStartDocument is called once content has started. The parameterless overload is
            // used, so no standalone attribute appears in the declaration.
            xtw.WriteStartDocument();
            // The indentation set here applies to everything written after it. It adds whitespace
            // between elements only, not inside attribute values.
            xtw.Formatting = Formatting.Indented;
            // Prefixed names such as "cfdi:Comprobante" are passed to the writer as plain text.
            // The matching xmlns attributes are written by hand right after. Every prefix that a
            // later element uses in its name must be declared on this root element, and under the
            // same condition that later writes that element.
            xtw.WriteStartElement("cfdi:Comprobante");
            // All root attributes, namespace declarations included, have to be written before the
            // first child element starts. Once cfdi:Emisor is opened, a further
            // WriteStartAttribute would land on the child instead of the root.
            xtw.WriteStartAttribute("xmlns:cfdi"); xtw.WriteString("http://www.sat.gob.mx/cfd/3"); xtw.WriteEndAttribute();
            // The xsi prefix is needed by the schemaLocation attribute further down. That
            // attribute is written unconditionally, so this declaration has no condition either.
            xtw.WriteStartAttribute("xmlns:xsi"); xtw.WriteString("http://www.w3.org/2001/XMLSchema-instance"); xtw.WriteEndAttribute();

            // This null guard protects only the namespace scan. The Conceptos loop further down
            // enumerates the list without a test, so a null list gets no further than that loop
            // before it throws.
            if (comprobante.Conceptos != null)
            {
                // Find is only a presence test. The loop then stops at the first concept that
                // carries PorCuentadeTerceros, so xmlns:terceros is written once however many
                // concepts use it.
                if (comprobante.Conceptos.Find(x => x.ComplementoConcepto != null) != null)
                {
                    // FindAll returns a new list of the concepts that have a ComplementoConcepto
                    // object, kept in their original order. A concept whose complement object
                    // exists but holds no PorCuentadeTerceros is still included, and the loop
                    // below filters it out. With three concepts where only the second and third
                    // carry complement objects, the loop checks those two and stops at the first
                    // one that has third-party data.
                    List<CFDLib.Entities.ConceptoEntity> conceptosWithComplemento = comprobante.Conceptos.FindAll(x => x.ComplementoConcepto != null);
                    foreach (CFDLib.Entities.ConceptoEntity con in conceptosWithComplemento)
                    {
                        // The null test on ComplementoConcepto repeats the FindAll predicate, so
                        // only the PorCuentadeTerceros part decides here. A concept whose
                        // complement object has no third-party data falls through, and the loop
                        // moves on to the next one.
                        if (con.ComplementoConcepto != null && con.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            xtw.WriteStartAttribute("xmlns:terceros"); xtw.WriteString("http://www.sat.gob.mx/terceros"); xtw.WriteEndAttribute();
                            break;
                        }
                    }
                }
            }

            // Each namespace below is declared under the same test as its schema location pair and
            // as the block that writes its element. If one condition changes without the others,
            // an element can be written with an undeclared prefix, or a namespace can be declared
            // and located that nothing in the document uses.
            if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
            {
                // The prefix is declared as soon as the local-tax object exists, even when both of
                // its lists are empty. The implocal block inside cfdi:Complemento tests the same
                // object, so whenever the prefix is declared it is also used.
                xtw.WriteStartAttribute("xmlns:implocal"); xtw.WriteString("http://www.sat.gob.mx/implocal"); xtw.WriteEndAttribute();
            }
            // ComplementoDetallista sits directly on the comprobante, not under Complemento. Its
            // test therefore does not need Complemento to be non-null, unlike every test around
            // it.
            if (comprobante.ComplementoDetallista != null)
            {
                xtw.WriteStartAttribute("xmlns:detallista"); xtw.WriteString("http://www.sat.gob.mx/detallista"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
            {
                // Payroll 1.1 in NominaEntity gets the nomina prefix, and payroll 1.2 in
                // NominaEntity12 gets nomina12 from the next test. Both can be set at once. Then
                // both prefixes and both schema pairs are added, and both payroll blocks are
                // written inside the same cfdi:Complemento.
                xtw.WriteStartAttribute("xmlns:nomina"); xtw.WriteString("http://www.sat.gob.mx/nomina"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
            {
                // NominaEntity12 is also read when TipoCambio and each concept's cantidad are
                // written, and it forces both to "1". Setting this one property therefore changes
                // a root attribute and every concept, as well as adding this prefix.
                xtw.WriteStartAttribute("xmlns:nomina12"); xtw.WriteString("http://www.sat.gob.mx/nomina12"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.Nomina12 != null) {
                xtw.WriteStartAttribute("xmlns:nomina12"); xtw.WriteString("http://www.sat.gob.mx/nomina12"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
            {
                // Once this object exists, the notary block writes DescInmuebles unconditionally.
                // Even an otherwise empty notary object produces a NotariosPublicos element with
                // an empty DescInmuebles child, so the prefix declared here is always used when it
                // is declared.
                xtw.WriteStartAttribute("xmlns:notariospublicos"); xtw.WriteString("http://www.sat.gob.mx/notariospublicos"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
            {
                // Used-vehicle data is a single object. The construction, foreign-trade and INE
                // complements, by contrast, are lists, and each entry of those lists writes its
                // own element.
                xtw.WriteStartAttribute("xmlns:vehiculousado"); xtw.WriteString("http://www.sat.gob.mx/vehiculousado"); xtw.WriteEndAttribute();
            }
            // The vehicle-sale namespace is declared on the root, but its element is written
            // inside each concept's ComplementoConcepto, not inside cfdi:Complemento.
            if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
            {
                xtw.WriteStartAttribute("xmlns:ventavehiculos"); xtw.WriteString("http://www.sat.gob.mx/ventavehiculos"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
            {
                // The list only has to be non-null here. An empty list still declares the prefix,
                // adds its schema pair and opens cfdi:Complemento, but the loop inside then writes
                // no parcialesconstruccion element.
                xtw.WriteStartAttribute("xmlns:servicioparcial"); xtw.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
            {
                // An empty ComercioExteriorConstruccion list also counts as present here. The same
                // applies in the schema list, in the test that opens cfdi:Complemento and in the
                // importe format choice, which switches every concept to two decimals even when no
                // cce element is written.
                xtw.WriteStartAttribute("xmlns:cce"); xtw.WriteString("http://www.sat.gob.mx/ComercioExterior"); xtw.WriteEndAttribute();
            }
            if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
            {
                // INEConstruccion is likewise tested only for null. An empty list declares the
                // prefix and opens cfdi:Complemento, with no ine:INE element inside.
                xtw.WriteStartAttribute("xmlns:ine"); xtw.WriteString("http://www.sat.gob.mx/ine"); xtw.WriteEndAttribute();
            }
            // Pagos needs a non-empty list, not just a non-null object. The schema location and
            // the pago10:Pagos block use the same three-part test, so an empty list gives neither
            // the prefix nor the element.
            if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
            {
                xtw.WriteStartAttribute("xmlns:pago10"); xtw.WriteString("http://www.sat.gob.mx/Pagos"); xtw.WriteEndAttribute();
            }
            // Same rule for the fiscal legends: no entries means no prefix, no schema pair and no
            // element.
            if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
            {
                xtw.WriteStartAttribute("xmlns:leyendasFisc"); xtw.WriteString("http://www.sat.gob.mx/leyendasFiscales"); xtw.WriteEndAttribute();
            }

            // schemaLocation is a space-separated list of namespace/URL pairs. Version "3.0"
            // points at cfdv3.xsd; every other version string, "3.2" included, points at
            // cfdv32.xsd. Each pair is appended with a leading space, as in " ns1 url1" + " ns2
            // url2". The pairs appear in the order they are appended below.
            string xsd = comprobante.Version == "3.0" ? " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv3.xsd" : " http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd" ;

            // With version 3.2 and only local taxes present, xsd holds the base pair followed by
            // the implocal pair. After Trim, the attribute value is exactly four space-separated
            // tokens: two namespace names, each followed by its schema URL.
            if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
            {
                xsd += " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
            }
            if (comprobante.ComplementoDetallista != null)
            {
                // Like its declaration, this pair depends only on ComplementoDetallista on the
                // comprobante itself, not on anything under Complemento.
                xsd += " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
            {
                // Payroll 1.1 is located against the nomina11 schema file. The Version attribute
                // written later comes from the model and is not compared with this choice.
                xsd += " http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina11.xsd";
            }

            if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
            {
                xsd += " http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
            }
            //Agregar el xsd a todos los complementos que no están como ley, bajo una condicion si el complemento es requerido
            if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
            {
                xsd += " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
            {
                // One pair is added however the vehicle object is filled in. The pair depends only
                // on the object being non-null, not on any of its fields.
                xsd += " http://www.sat.gob.mx/vehiculousado http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
            {
                // The vehicle-sale pair names the 1.1 schema file. The version attribute written
                // inside each concept's VentaVehiculos element is copied from the model and is not
                // tied to this choice.
                xsd += " http://www.sat.gob.mx/ventavehiculos http://www.sat.gob.mx/sitio_internet/cfd/ventavehiculos/ventavehiculos11.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
            {
                xsd += " http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
            {
                // The foreign-trade schema file is fixed here. The Version of each
                // cce:ComercioExterior entry is copied from that entry and does not affect which
                // file is named.
                xsd += " http://www.sat.gob.mx/ComercioExterior http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior/ComercioExterior10.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
            {
                // Only one INE pair is appended, even when the list holds several entries. Every
                // ine:INE element written later relies on this one location.
                xsd += " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
            }
            if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
            {
                xsd += " http://www.sat.gob.mx/Pagos http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd";
            }

            // Same first-match test as the xmlns:terceros declaration. The break keeps the
            // terceros pair from being appended once per concept, and this test must stay
            // identical to the one for the declaration.
            if (comprobante.Conceptos != null)
            {
                if (comprobante.Conceptos.Find(x => x.ComplementoConcepto != null) != null)
                {
                    List<CFDLib.Entities.ConceptoEntity> conceptosWithComplemento = comprobante.Conceptos.FindAll(x => x.ComplementoConcepto != null);
                    foreach (CFDLib.Entities.ConceptoEntity con in conceptosWithComplemento)
                    {
                        if (con.ComplementoConcepto != null && con.ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            xsd += " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd";
                            break;
                        }
                    }
                }
            }
            // The legends pair is appended after the terceros pair. The pairs in schemaLocation
            // therefore come in a different order from the xmlns declarations on the root, where
            // terceros was declared first and legends last.
            if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
            {
                xsd += " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
            }
            // Trim removes the leading space that every appended pair begins with. The single
            // spaces between pairs stay.
            xtw.WriteStartAttribute("xsi:schemaLocation"); xtw.WriteString(xsd.Trim()); xtw.WriteEndAttribute();
            // Version is written from the model and also selects the schema file and the 2.2/3.2
            // attributes, so it must be non-null.
            xtw.WriteStartAttribute("version"); xtw.WriteString(comprobante.Version.Trim()); xtw.WriteEndAttribute();
            // Serie is skipped when it is null or empty. A value made only of spaces passes the
            // test and, after Trim, is written as an empty serie attribute.
            if (string.IsNullOrEmpty(comprobante.Serie) == false)
            {
                xtw.WriteStartAttribute("serie"); xtw.WriteString(comprobante.Serie.Trim()); xtw.WriteEndAttribute();
            }
            // Folio is always written through ToString, while serie is optional.
            xtw.WriteStartAttribute("folio"); xtw.WriteString(comprobante.Folio.ToString().Trim()); xtw.WriteEndAttribute();
            // The date comes already formatted from FechaFormatted, so its layout is whatever the
            // model produces. This method applies only Trim, and the value must be non-null.
            xtw.WriteStartAttribute("fecha"); xtw.WriteString(comprobante.FechaFormatted.Trim()); xtw.WriteEndAttribute();
            // The seal is copied from the model; this method does not compute it, and it must be
            // non-null.
            xtw.WriteStartAttribute("sello"); xtw.WriteString(comprobante.Sello.Trim()); xtw.WriteEndAttribute();

            // formaDePago has no empty test before it. A null value throws, and an empty string
            // writes formaDePago="".
            xtw.WriteStartAttribute("formaDePago"); xtw.WriteString(comprobante.FormaDePago.Trim()); xtw.WriteEndAttribute();

            //Siempre imprimir el noCertificado
            xtw.WriteStartAttribute("noCertificado"); xtw.WriteString(comprobante.NoCertificado.Trim()); xtw.WriteEndAttribute();
            // Only the empty string skips certificado and condicionesDePago. A null value reaches
            // Trim and throws.
            if (comprobante.Certificado != string.Empty)
            {
                // An empty Certificado leaves the attribute out, so the document can be produced
                // before a certificate is set. noCertificado, by contrast, is written even when it
                // is empty.
                xtw.WriteStartAttribute("certificado"); xtw.WriteString(comprobante.Certificado.Trim()); xtw.WriteEndAttribute();
            }
            if (comprobante.CondicionesDePago != string.Empty)
            {
                xtw.WriteStartAttribute("condicionesDePago"); xtw.WriteString(comprobante.CondicionesDePago.Trim()); xtw.WriteEndAttribute();
            }
            // Amounts use the shared format, so a SubTotal of 1234.5 with two decimals becomes
            // "1234.50". descuento is always written, so a zero discount appears as "0.00".
            xtw.WriteStartAttribute("subTotal"); xtw.WriteString(comprobante.SubTotal.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
            xtw.WriteStartAttribute("descuento"); xtw.WriteString(comprobante.Descuento.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
            // motivoDescuento depends only on its own text, not on the amount. A zero discount can
            // therefore carry a reason, and a nonzero discount can be written without one.
            if (!string.IsNullOrEmpty(comprobante.MotivoDescuento))
            {
                xtw.WriteStartAttribute("motivoDescuento"); xtw.WriteString(comprobante.MotivoDescuento.Trim()); xtw.WriteEndAttribute();
            }

            // With HideExchangeRate set, the attribute is left out entirely. Otherwise a document
            // with a nomina 1.2 complement always gets "1", whatever TipoCambio holds.
            if (!configuracion.HideExchangeRate)
            {
                xtw.WriteStartAttribute("TipoCambio");
                // Without payroll 1.2 and with two decimals, a TipoCambio of 17.5 is written
                // "17.50". The same model with NominaEntity12 set writes "1" instead.
                xtw.WriteString((comprobante.Complemento == null || comprobante.Complemento.NominaEntity12 == null) ? comprobante.TipoCambio.ToString(CantidadDecimalesFormated).Replace(",", "").Trim() : "1");
                xtw.WriteEndAttribute();
            }

            // Moneda is optional and independent of the HideExchangeRate switch. A document can
            // therefore carry an exchange rate with no currency, or a currency with no exchange
            // rate.
            if (string.IsNullOrEmpty(comprobante.Moneda) == false)
            {
                xtw.WriteStartAttribute("Moneda"); xtw.WriteString(comprobante.Moneda.Trim()); xtw.WriteEndAttribute();
            }
            // total is written from the model's Total exactly as stored. Nothing here checks it
            // against subTotal, descuento or the tax totals, so the caller must keep them
            // consistent. With four decimals, 1160 becomes "1160.0000".
            xtw.WriteStartAttribute("total"); xtw.WriteString(comprobante.Total.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
            // metodoDePago is optional and skipped when null or empty. Unlike formaDePago, it is
            // tested before Trim, so a null value does not throw.
            if (string.IsNullOrEmpty(comprobante.MetodoDePago) == false)
            {
                xtw.WriteStartAttribute("metodoDePago"); xtw.WriteString(comprobante.MetodoDePago.Trim()); xtw.WriteEndAttribute();
            }
            // The value is turned into text by its own ToString and written unconditionally. For
            // an enum member that text is the member name.
            xtw.WriteStartAttribute("tipoDeComprobante"); xtw.WriteString(comprobante.TipoDeComprobante.ToString().Trim()); xtw.WriteEndAttribute();

            // Only versions "2.2" and "3.2" get the original-folio attributes, LugarExpedicion and
            // the RegimenFiscal child of Emisor. For those versions, LugarExpedicion and
            // Emisor.RegimenFiscal are required.
            if (comprobante.Version == "2.2" || comprobante.Version == "3.2" )
            {
                // Each original-folio value has its own test for "unset": amounts not above zero,
                // and strings that are null or empty.
                if (comprobante.MontoFolioFiscalOrig > 0)
                {
                    // With two decimals, 2500 is written "2500.00". A value of zero or below
                    // leaves the attribute out.
                    xtw.WriteStartAttribute("MontoFolioFiscalOrig"); xtw.WriteString(comprobante.MontoFolioFiscalOrig.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                }
                // Dates up to 1 January 1950 count as unset, which covers DateTime.MinValue. Later
                // dates are formatted by FacturaHandler's ISO 8601 helper rather than taken from
                // FechaFormatted.
                if (comprobante.FechaFolioFiscalOrig > new DateTime(1950,1,1))
                {
                    // A FacturaHandler instance is created only for this one call and is not used
                    // anywhere else in the method.
                    xtw.WriteStartAttribute("FechaFolioFiscalOrig"); xtw.WriteString(new CFDLib.Bussines.FacturaHandler().FormatDateISO8601(comprobante.FechaFolioFiscalOrig)); xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig) == false)
                {
                    xtw.WriteStartAttribute("SerieFolioFiscalOrig"); xtw.WriteString(comprobante.SerieFolioFiscalOrig.Trim()); xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.FolioFiscalOrig) == false)
                {
                    xtw.WriteStartAttribute("FolioFiscalOrig"); xtw.WriteString(comprobante.FolioFiscalOrig.Trim()); xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.NumCtaPago) == false)
                {
                    // NumCtaPago, like the original-document serie and folio, is written only for
                    // versions 2.2 and 3.2. For any other version, the values held in the model
                    // are ignored.
                    xtw.WriteStartAttribute("NumCtaPago"); xtw.WriteString(comprobante.NumCtaPago.Trim()); xtw.WriteEndAttribute();
                }
                xtw.WriteStartAttribute("LugarExpedicion"); xtw.WriteString(comprobante.LugarExpedicion.Trim()); xtw.WriteEndAttribute();
            }


            // Emisor's own attributes, rfc and the optional nombre, must be written before its
            // first child element, DomicilioFiscal. Once a child element starts, the Emisor start
            // tag is closed.
            xtw.WriteStartElement("cfdi:Emisor");
            xtw.WriteStartAttribute("rfc");
            // The issuer RFC is required, and a null value throws. It is trimmed but not checked
            // for length or format.
            xtw.WriteString(comprobante.Emisor.RFC.Trim());
            xtw.WriteEndAttribute();
            if (string.IsNullOrEmpty(comprobante.Emisor.Nombre) == false)
            {
                xtw.WriteStartAttribute("nombre");
                xtw.WriteString(comprobante.Emisor.Nombre.Trim());
                xtw.WriteEndAttribute();
            }

            // Inside DomicilioFiscal, calle, municipio, estado, pais and codigoPostal are written
            // without an empty test. All five must be non-null whenever the address object is
            // present.
            if (comprobante.Emisor.DomicilioFiscal != null)
            {
                // The address attributes come out in a fixed order: calle, the optional numbers,
                // colonia, localidad and referencia, then municipio, estado, pais and
                // codigoPostal. Reordering these calls changes the attribute order in the output.
                xtw.WriteStartElement("cfdi:DomicilioFiscal");
                xtw.WriteStartAttribute("calle");
                xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Calle.Trim());
                xtw.WriteEndAttribute();
                // A null or empty street number skips the attribute. An address with no numbers
                // then carries only calle, any optional text fields that are set, and the four
                // required fields.
                if (string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior) == false)
                {
                    xtw.WriteStartAttribute("noExterior");
                    xtw.WriteString(comprobante.Emisor.DomicilioFiscal.NoExterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior) == false)
                {
                    xtw.WriteStartAttribute("noInterior");
                    xtw.WriteString(comprobante.Emisor.DomicilioFiscal.NoInterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia) == false)
                {
                    xtw.WriteStartAttribute("colonia");
                    xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Colonia.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad) == false)
                {
                    xtw.WriteStartAttribute("localidad");
                    xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Localidad.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia) == false)
                {
                    xtw.WriteStartAttribute("referencia");
                    xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Referencia.Trim());
                    xtw.WriteEndAttribute();
                }
                xtw.WriteStartAttribute("municipio");
                xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Municipio.Trim());
                xtw.WriteEndAttribute();
                xtw.WriteStartAttribute("estado");
                xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Estado.Trim());
                xtw.WriteEndAttribute();
                xtw.WriteStartAttribute("pais");
                xtw.WriteString(comprobante.Emisor.DomicilioFiscal.Pais.Trim());
                xtw.WriteEndAttribute();
                xtw.WriteStartAttribute("codigoPostal");
                xtw.WriteString(comprobante.Emisor.DomicilioFiscal.CodigoPostal.Trim());
                xtw.WriteEndAttribute();
                // Closes cfdi:DomicilioFiscal. ExpedidoEn and RegimenFiscal follow it as further
                // children of Emisor.
                xtw.WriteEndElement();
            }
            // ExpedidoEn requires only pais; every other field is optional here, unlike in
            // DomicilioFiscal.
            if (comprobante.Emisor.ExpedidoEn != null)
            {
                // Like the receiver's Domicilio, this element can end up with pais as its only
                // attribute when every optional field is null or empty.
                xtw.WriteStartElement("cfdi:ExpedidoEn");
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle) == false)
                {
                    xtw.WriteStartAttribute("calle");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Calle.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior) == false)
                {
                    xtw.WriteStartAttribute("noExterior");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.NoExterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior) == false)
                {
                    xtw.WriteStartAttribute("noInterior");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.NoInterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia) == false)
                {
                    xtw.WriteStartAttribute("colonia");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Colonia.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad) == false)
                {
                    xtw.WriteStartAttribute("localidad");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Localidad.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia) == false)
                {
                    xtw.WriteStartAttribute("referencia");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Referencia.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio) == false)
                {
                    xtw.WriteStartAttribute("municipio");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Municipio.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado) == false)
                {
                    xtw.WriteStartAttribute("estado");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.Estado.Trim());
                    xtw.WriteEndAttribute();
                }
                xtw.WriteStartAttribute("pais");
                // pais is written even when the model holds an empty string, which gives pais="".
                // Only a null value throws.
                xtw.WriteString(comprobante.Emisor.ExpedidoEn.Pais.Trim());
                xtw.WriteEndAttribute();
                if (string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal) == false)
                {
                    xtw.WriteStartAttribute("codigoPostal");
                    xtw.WriteString(comprobante.Emisor.ExpedidoEn.CodigoPostal.Trim());
                    xtw.WriteEndAttribute();
                }
                xtw.WriteEndElement();
            }
            // This repeats the version test used for the root attributes, and the two tests must
            // agree. For versions 2.2 and 3.2, Emisor then gets the RegimenFiscal child as well as
            // the root getting LugarExpedicion.
            if (comprobante.Version == "2.2" || comprobante.Version == "3.2")
            {
                // RegimenFiscal is written while cfdi:Emisor is still open, so it lands inside
                // Emisor after the address elements. It must stay before the WriteEndElement that
                // closes Emisor.
                xtw.WriteStartElement("cfdi:RegimenFiscal");
                    xtw.WriteStartAttribute("Regimen");
                    // RegimenFiscal is a single string, so at most one cfdi:RegimenFiscal child is
                    // written. An empty string still produces the element, with Regimen="".
                    xtw.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                    xtw.WriteEndAttribute();
                xtw.WriteEndElement();
            }

            // Closes cfdi:Emisor, so cfdi:Receptor starts as its sibling.
            xtw.WriteEndElement();
            // cfdi:Receptor is written unconditionally, so Receptor must be non-null. Its rfc and
            // nombre attributes come before the optional address child.
            xtw.WriteStartElement("cfdi:Receptor");
            xtw.WriteStartAttribute("rfc");
            // The receiver RFC is required and trimmed. A null value throws
            // NullReferenceException.
            xtw.WriteString(comprobante.Receptor.RFC.Trim());
            xtw.WriteEndAttribute();
            // The receiver's nombre is always written and must be non-null, whereas the issuer's
            // nombre is optional.
            xtw.WriteStartAttribute("nombre");
            xtw.WriteString(comprobante.Receptor.Nombre.Trim());
            xtw.WriteEndAttribute();
            // With a null Domicilio, Receptor is written with only its two attributes. A non-null
            // one adds the cfdi:Domicilio child, in which pais is the only required attribute.
            if (comprobante.Receptor.Domicilio != null)
            {
                xtw.WriteStartElement("cfdi:Domicilio");
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle) == false)
                {
                    xtw.WriteStartAttribute("calle");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Calle.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior) == false)
                {
                    xtw.WriteStartAttribute("noExterior");
                    xtw.WriteString(comprobante.Receptor.Domicilio.NoExterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior) == false)
                {
                    xtw.WriteStartAttribute("noInterior");
                    xtw.WriteString(comprobante.Receptor.Domicilio.NoInterior.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia) == false)
                {
                    xtw.WriteStartAttribute("colonia");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Colonia.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad) == false)
                {
                    xtw.WriteStartAttribute("localidad");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Localidad.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia) == false)
                {
                    xtw.WriteStartAttribute("referencia");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Referencia.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio) == false)
                {
                    xtw.WriteStartAttribute("municipio");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Municipio.Trim());
                    xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado) == false)
                {
                    xtw.WriteStartAttribute("estado");
                    xtw.WriteString(comprobante.Receptor.Domicilio.Estado.Trim());
                    xtw.WriteEndAttribute();
                }
                xtw.WriteStartAttribute("pais");
                xtw.WriteString(comprobante.Receptor.Domicilio.Pais.Trim());
                xtw.WriteEndAttribute();
                if (string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal) == false)
                {
                    xtw.WriteStartAttribute("codigoPostal");
                    xtw.WriteString(comprobante.Receptor.Domicilio.CodigoPostal.Trim());
                    xtw.WriteEndAttribute();
                }
                xtw.WriteEndElement();
            }
            // Closes cfdi:Receptor. When Domicilio is present, the WriteEndElement just before
            // this one closes cfdi:Domicilio first.
            xtw.WriteEndElement();
            // Conceptos is iterated here without a null test, so it must be non-null at this
            // point. An empty list writes an empty cfdi:Conceptos element.
            xtw.WriteStartElement("cfdi:Conceptos");
            // Concepts are written in list order, one cfdi:Concepto for each entry. If the same
            // entry appears twice in the list, it is written twice.
            foreach (CFDLib.Entities.ConceptoEntity obj in comprobante.Conceptos)
            {
                xtw.WriteStartElement("cfdi:Concepto");
                // With a nomina 1.2 complement, every concept's cantidad is written as "1"
                // whatever the model holds. Otherwise the shared decimal format applies.
                xtw.WriteStartAttribute("cantidad"); xtw.WriteString((comprobante.Complemento == null || comprobante.Complemento.NominaEntity12 == null) ? obj.Cantidad.ToString(CantidadDecimalesFormated).Replace(",", "").Trim() : "1"); xtw.WriteEndAttribute();
                // unidad is optional, and a null or empty value leaves the attribute out. The same
                // test applies to noIdentificacion just below.
                if (string.IsNullOrEmpty(obj.Unidad) == false)
                {
                    xtw.WriteStartAttribute("unidad"); xtw.WriteString(obj.Unidad.Trim()); xtw.WriteEndAttribute();
                }
                if (string.IsNullOrEmpty(obj.NoIdentificacion) == false)
                {
                    xtw.WriteStartAttribute("noIdentificacion"); xtw.WriteString(obj.NoIdentificacion.Trim()); xtw.WriteEndAttribute();
                }
                // descripcion is required and trimmed. WriteString escapes characters such as &
                // and < inside attribute values, so the model can hold them unescaped.
                xtw.WriteStartAttribute("descripcion"); xtw.WriteString(obj.Descripcion.Trim()); xtw.WriteEndAttribute();
                // With three decimals, 12.5 is written "12.500". Unlike importe, valorUnitario
                // keeps the configured decimals even when a foreign-trade complement is present.
                xtw.WriteStartAttribute("valorUnitario"); xtw.WriteString(obj.ValorUnitario.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                // importe switches to two decimals whenever a foreign-trade complement is present,
                // regardless of CantidadDecimales. For example, 10.456 is written "10.46" instead
                // of "10.456" when three decimals are configured.
                xtw.WriteStartAttribute("importe"); xtw.WriteString(obj.Importe.ToString((comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null) ? "N2" : CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                // Children of each cfdi:Concepto come out in call order: the InformacionAduanera
                // entries, then the CuentaPredial entries, then ComplementoConcepto. Moving a
                // block changes that order in the document.
                if (obj.InformacionAduanera != null && obj.InformacionAduanera.Count > 0)
                {
                    // Each customs entry writes one element with numero, fecha and aduana, all
                    // required. Here fecha is a string and is written as stored, unlike the
                    // DateTime customs dates in the complements, which are formatted.
                    foreach (CFDLib.Entities.InformacionAduaneraEntity i in obj.InformacionAduanera)
                    {
                        xtw.WriteStartElement("cfdi:InformacionAduanera");
                        xtw.WriteStartAttribute("numero"); xtw.WriteString(i.Numero.Trim()); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("fecha"); xtw.WriteString(i.Fecha.Trim()); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("aduana"); xtw.WriteString(i.Aduana.Trim()); xtw.WriteEndAttribute();
                        xtw.WriteEndElement();
                    }
                }
                // There is no Count test here, but an empty list writes nothing anyway; only null
                // skips the loop.
                if (obj.CuentaPredial != null)
                {
                    // Each entry writes one cfdi:CuentaPredial whose numero is taken from the
                    // entry's CuentaPredial property. A null property throws.
                    foreach (CFDLib.Entities.CuentaPredialEntity cp in obj.CuentaPredial)
                    {
                        xtw.WriteStartElement("cfdi:CuentaPredial");
                        xtw.WriteStartAttribute("numero"); xtw.WriteString(cp.CuentaPredial.Trim()); xtw.WriteEndAttribute();
                        xtw.WriteEndElement();
                    }
                }

                // ComplementoConcepto opens for a concept when the document has VentaVehiculos or
                // when this concept has PorCuentadeTerceros. VentaVehiculos belongs to the whole
                // document, so the same vehicle data is repeated inside every concept. The element
                // is closed once, after both inner blocks, so the two tests inside must stay
                // within this combined test.
                if ((comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null) || (obj.ComplementoConcepto != null && obj.ComplementoConcepto.PorCuentadeTerceros != null))
                {
                    xtw.WriteStartElement("cfdi:ComplementoConcepto");

                    if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                    {
                        // The vehicle data is read from the document-level complement, not from
                        // the concept. Every concept therefore writes the same values.
                        CFDLib.Entities.Complementos.VentaVehiculosEntity ve = comprobante.Complemento.VentaVehiculos;
                        xtw.WriteStartElement("ventavehiculos:VentaVehiculos");
                        xtw.WriteStartAttribute("version");
                        xtw.WriteString(ve.Version.Trim());
                        xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("ClaveVehicular");
                        // ClaveVehicular and Niv are written as stored, without Trim, while
                        // version is trimmed. Any surrounding spaces in those two values reach the
                        // document.
                        xtw.WriteString(ve.ClaveVehicular);
                        xtw.WriteEndAttribute();
                        if (string.IsNullOrEmpty(ve.NIV) == false)
                        {
                            xtw.WriteStartAttribute("Niv");
                            xtw.WriteString(ve.NIV);
                            xtw.WriteEndAttribute();
                        }
                        // The customs sub-element depends only on AduanaNumero. Its fecha is
                        // always written as a date without time, and aduana is optional.
                        if (string.IsNullOrEmpty(ve.AduanaNumero) == false)
                        {
                            xtw.WriteStartElement("ventavehiculos:InformacionAduanera");
                            xtw.WriteStartAttribute("numero");
                            xtw.WriteString(ve.AduanaNumero);
                            xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("fecha");
                            xtw.WriteString(ve.AduanaFecha.ToString("yyyy-MM-dd"));
                            xtw.WriteEndAttribute();
                            if (string.IsNullOrEmpty(ve.Aduana) == false)
                            {
                                xtw.WriteStartAttribute("aduana");
                                xtw.WriteString(ve.Aduana);
                                xtw.WriteEndAttribute();
                            }
                            xtw.WriteEndElement();
                        }
                        // Closes ventavehiculos:VentaVehiculos. Any third-party block for the same
                        // concept follows it inside the same cfdi:ComplementoConcepto.
                        xtw.WriteEndElement();
                    }
                    if (obj.ComplementoConcepto != null && obj.ComplementoConcepto.PorCuentadeTerceros != null)
                    {
                        xtw.WriteStartElement("terceros:PorCuentadeTerceros");
                        //Write Attributes
                        xtw.WriteStartAttribute("version"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.Version.Trim()); xtw.WriteEndAttribute();
                        // The third party's version and rfc are required and trimmed. nombre is
                        // optional and skipped when null or empty.
                        xtw.WriteStartAttribute("rfc"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()); xtw.WriteEndAttribute();
                        if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.Nombre))
                        {
                            xtw.WriteStartAttribute("nombre"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()); xtw.WriteEndAttribute();
                        }
                        // Every address attribute of the third party is optional here. A non-null
                        // object whose fields are all empty writes an element with no attributes.
                        if (obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                        {
                            xtw.WriteStartElement("terceros:InformacionFiscalTercero ");
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle))
                            {
                                xtw.WriteStartAttribute("calle"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior))
                            {
                                xtw.WriteStartAttribute("noExterior"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior))
                            {
                                xtw.WriteStartAttribute("noInterior"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia))
                            {
                                xtw.WriteStartAttribute("colonia"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad))
                            {
                                xtw.WriteStartAttribute("localidad"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia))
                            {
                                xtw.WriteStartAttribute("referencia"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio))
                            {
                                xtw.WriteStartAttribute("municipio"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado))
                            {
                                xtw.WriteStartAttribute("estado"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais))
                            {
                                xtw.WriteStartAttribute("pais"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
                            {
                                xtw.WriteStartAttribute("codigoPostal"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()); xtw.WriteEndAttribute();
                            }
                            xtw.WriteEndElement();
                        }
                        // At this level customs data is a single object, not a list. Inside each
                        // Parte it is a list, and each entry there writes its own element.
                        if (obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                        {
                            xtw.WriteStartElement("terceros:InformacionAduanera");
                            //Write Attributes
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                            {
                                xtw.WriteStartAttribute("numero"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim()); xtw.WriteEndAttribute();
                            }
                            // DateTime.MinValue means "no date" here and in the Parte customs
                            // entries. The fecha attribute is then left out rather than written as
                            // 0001-01-01.
                            if (obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                            {
                                xtw.WriteStartAttribute("fecha"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                            {
                                xtw.WriteStartAttribute("aduana"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim()); xtw.WriteEndAttribute();
                            }
                            xtw.WriteEndElement();
                        }
                        // Each Parte writes one terceros:Parte. Its children are written before
                        // WriteEndElement closes it, so they stay nested inside that Parte.
                        if (obj.ComplementoConcepto.PorCuentadeTerceros.Parte != null && obj.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                        {
                            foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte par in obj.ComplementoConcepto.PorCuentadeTerceros.Parte)
                            {
                                xtw.WriteStartElement("terceros:Parte");
                                // Parte quantities always use six decimals, regardless of
                                // CantidadDecimales, so 2 becomes "2.000000". Neither this value
                                // nor the amounts below are trimmed.
                                xtw.WriteStartAttribute("cantidad"); xtw.WriteString(par.Cantidad.ToString("N6").Replace(",", "")); xtw.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(par.Unidad))
                                {
                                    xtw.WriteStartAttribute("unidad"); xtw.WriteString(par.Unidad.Trim()); xtw.WriteEndAttribute();
                                }
                                // noIdentificacion is required and trimmed. descripcion is written
                                // without Trim, so any surrounding spaces are kept.
                                xtw.WriteStartAttribute("noIdentificacion"); xtw.WriteString(par.NoIdentificacion.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("descripcion"); xtw.WriteString(par.Descripcion); xtw.WriteEndAttribute();
                                // valorUnitario and importe of a Parte are left out when zero or
                                // negative.
                                if (par.ValorUnitario > 0)
                                {
                                    // With two decimals, a Parte valorUnitario of 99.999 is
                                    // rounded to "100.00". Values above 1000 lose their group
                                    // separator through Replace.
                                    xtw.WriteStartAttribute("valorUnitario"); xtw.WriteString(par.ValorUnitario.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (par.Importe > 0)
                                {
                                    xtw.WriteStartAttribute("importe"); xtw.WriteString(par.Importe.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (par.InformacionAduanera != null && par.InformacionAduanera.Count > 0)
                                {
                                    // The customs entries of a Parte use the same
                                    // DateTime.MinValue rule for fecha as the single third-party
                                    // customs object.
                                    foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera ia in par.InformacionAduanera)
                                    {
                                        xtw.WriteStartElement("terceros:InformacionAduanera");
                                        if (!string.IsNullOrEmpty(ia.Numero))
                                        {
                                            xtw.WriteStartAttribute("numero"); xtw.WriteString(ia.Numero.Trim()); xtw.WriteEndAttribute();
                                        }
                                        if (ia.Fecha != DateTime.MinValue)
                                        {
                                            xtw.WriteStartAttribute("fecha"); xtw.WriteString(ia.Fecha.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ia.Aduana))
                                        {
                                            xtw.WriteStartAttribute("aduana"); xtw.WriteString(ia.Aduana.Trim()); xtw.WriteEndAttribute();
                                        }
                                        xtw.WriteEndElement();
                                    }
                                }
                                xtw.WriteEndElement();
                            }
                        }
                        // Unlike the concept-level list, the third-party CuentaPredial is a single
                        // object whose Numero is required.
                        if (obj.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null)
                        {
                            xtw.WriteStartElement("terceros:CuentaPredial");
                            xtw.WriteStartAttribute("numero"); xtw.WriteString(obj.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()); xtw.WriteEndAttribute();
                            xtw.WriteEndElement();
                        }
                        // terceros:Impuestos is written whenever the object exists. With both
                        // lists empty or null, it is an empty element.
                        if (obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                        {
                            xtw.WriteStartElement("terceros:Impuestos");
                            if (obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                            {
                                xtw.WriteStartElement("terceros:Retenciones");
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion ret in obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                {
                                    xtw.WriteStartElement("terceros:Retencion");
                                    //write attributes
                                    xtw.WriteStartAttribute("impuesto"); xtw.WriteString(Enum.GetName(typeof(CFDLib.Enumerations.enumImpuestoRetencion), ret.Impuesto).Trim()); xtw.WriteEndAttribute();
                                    // The retention importe uses the shared decimals without Trim.
                                    // With two decimals, 45.5 becomes "45.50".
                                    xtw.WriteStartAttribute("importe"); xtw.WriteString(ret.Importe.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    //Close
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            if (obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                            {
                                xtw.WriteStartElement("terceros:Traslados");
                                foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado trl in obj.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                {
                                    xtw.WriteStartElement("terceros:Traslado");
                                    //Write attributtes
                                    xtw.WriteStartAttribute("impuesto"); xtw.WriteString(trl.Impuesto.Trim()); xtw.WriteEndAttribute();
                                    // The rate is written as stored. With two decimals, 16 becomes
                                    // "16.00" and 0.16 becomes "0.16", so the model decides
                                    // whether rates are percentages or fractions.
                                    xtw.WriteStartAttribute("tasa"); xtw.WriteString(trl.Tasa.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("importe"); xtw.WriteString(trl.Importe.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }
                        // Closes terceros:PorCuentadeTerceros. Its children come out in this
                        // order: address, customs, Parte entries, CuentaPredial and Impuestos.
                        xtw.WriteEndElement();
                    }
                    // Closes cfdi:ComplementoConcepto. This call sits inside the combined test, so
                    // it runs only when the matching start element was written.
                    xtw.WriteEndElement();
                }


                // Closes the current cfdi:Concepto, after its customs entries, property accounts
                // and optional complement.
                xtw.WriteEndElement();
            }
            // Closes cfdi:Conceptos once all concepts have been written.
            xtw.WriteEndElement();


            // cfdi:Impuestos is always written. When the model has no Impuestos, it is an empty
            // element.
            xtw.WriteStartElement("cfdi:Impuestos");

            // Within Impuestos, the total attributes must be written before the Retenciones and
            // Traslados child elements start. That is why both totals come first.
            if (comprobante.Impuestos != null)
            {
                // The totals are nullable. Each is written only when it is set and at least one
                // matching tax line exists. When Impuestos is present, both Retenciones and
                // Traslados must be non-null lists, because their Count is read without a null
                // test.
                if (comprobante.Impuestos.TotalImpuestosRetenidos != null && comprobante.Impuestos.Retenciones.Count > 0)
                {
                    // A set total with an empty Retenciones list is left out. A model holding 0
                    // retained and no retention lines therefore writes no totalImpuestosRetenidos
                    // at all.
                    xtw.WriteStartAttribute("totalImpuestosRetenidos"); xtw.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                }
                if (comprobante.Impuestos.TotalImpuestosTrasladados != null && comprobante.Impuestos.Traslados.Count > 0)
                {
                    xtw.WriteStartAttribute("totalImpuestosTrasladados"); xtw.WriteString(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                }
                // The cfdi:Retenciones wrapper appears only when there is at least one line. Each
                // line becomes one cfdi:Retencion.
                if (comprobante.Impuestos.Retenciones.Count > 0)
                {
                    xtw.WriteStartElement("cfdi:Retenciones");
                    foreach (CFDLib.Entities.RetencionEntity ret in comprobante.Impuestos.Retenciones)
                    {
                        xtw.WriteStartElement("cfdi:Retencion");
                        // impuesto comes from the value's ToString, which gives the member name
                        // for an enum. importe uses the shared decimals.
                        xtw.WriteStartAttribute("impuesto"); xtw.WriteString(ret.Impuesto.ToString().Trim()); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("importe"); xtw.WriteString(ret.Importe.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                        xtw.WriteEndElement();
                    }
                    xtw.WriteEndElement();
                }
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    xtw.WriteStartElement("cfdi:Traslados");
                    foreach (CFDLib.Entities.TrasladoEntity tras in comprobante.Impuestos.Traslados)
                    {
                        xtw.WriteStartElement("cfdi:Traslado");
                        xtw.WriteStartAttribute("impuesto"); xtw.WriteString(tras.Impuesto.ToString().Trim()); xtw.WriteEndAttribute();
                        // As in the third-party block, the rate is written with the shared
                        // decimals exactly as stored. For example, 16 with two decimals becomes
                        // "16.00".
                        xtw.WriteStartAttribute("tasa"); xtw.WriteString(tras.Tasa.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("importe"); xtw.WriteString(tras.Importe.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute();
                        xtw.WriteEndElement();
                    }
                    xtw.WriteEndElement();
                }
            }
            // Closes cfdi:Impuestos, whether or not it got attributes or children.
            // cfdi:Complemento, if written, follows it as a sibling.
            xtw.WriteEndElement();

            // A null Complemento skips the whole section. The root then closes right after
            // cfdi:Impuestos.
            if (comprobante.Complemento != null)
            {
                // cfdi:Complemento is opened only when at least one of the listed complements has
                // something to write. This list must match the blocks inside it. A block whose
                // complement is not listed here is written only when some other listed complement
                // happens to be present. VentaVehiculos is not in the list; it is written inside
                // each concept instead.
                if (comprobante.Complemento.ImpuestosLocales != null || comprobante.Complemento.NominaEntity != null || comprobante.Complemento.NominaEntity12 != null || comprobante.Complemento.NotariosPublicosEntity != null || comprobante.Complemento.VehiculoUsado != null || comprobante.Complemento.ServiciosParcialesContruccion != null || comprobante.Complemento.ComercioExteriorConstruccion != null || comprobante.Complemento.INEConstruccion != null || (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0) || (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0))
                {
                    // Inside cfdi:Complemento, the complements are written in a fixed order: local
                    // taxes, payroll 1.1, payroll 1.2, notaries, used vehicle, construction,
                    // foreign trade, INE, payments and legends.
                    xtw.WriteStartElement("cfdi:Complemento");

                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        xtw.WriteStartElement("implocal:ImpuestosLocales");
                        // The local-tax version is required and trimmed. Both totals that follow
                        // are nullable and are written only when they have a value.
                        xtw.WriteStartAttribute("version"); xtw.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim()); xtw.WriteEndAttribute();
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                        {
                            // Local-tax totals, rates and amounts use a fixed two decimals,
                            // regardless of CantidadDecimales. A rate of 3.5 is written "3.50".
                            xtw.WriteStartAttribute("TotaldeRetenciones"); xtw.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                        {
                            xtw.WriteStartAttribute("TotaldeTraslados"); xtw.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                        }
                        // RetencionesLocales and TrasladosLocales must be non-null lists. Each
                        // entry becomes its own implocal:RetencionesLocales or
                        // implocal:TrasladosLocales element; the plural name is used once per
                        // entry, not as a wrapper around them.
                        if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                        {
                            // Each retention entry's name is required and trimmed. Its rate and
                            // amount always use two decimals.
                            foreach (CFDLib.Entities.RetencionLocalEntity impl in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                            {
                                xtw.WriteStartElement("implocal:RetencionesLocales");
                                xtw.WriteStartAttribute("ImpLocRetenido"); xtw.WriteString(impl.ImpLocRetenido.Trim()); xtw.WriteEndAttribute();
                                // With N2, an amount of 1234.567 is written "1234.57" whatever
                                // CantidadDecimales is.
                                xtw.WriteStartAttribute("TasadeRetencion"); xtw.WriteString(impl.TasadeRetencion.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("Importe"); xtw.WriteString(impl.Importe.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                                xtw.WriteEndElement();
                            }
                        }
                        if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                        {
                            foreach (CFDLib.Entities.TrasladoLocalEntity impl in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                            {
                                xtw.WriteStartElement("implocal:TrasladosLocales");
                                xtw.WriteStartAttribute("ImpLocTrasladado"); xtw.WriteString(impl.ImpLocTrasladado.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("TasadeTraslado"); xtw.WriteString(impl.TasadeTraslado.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("Importe"); xtw.WriteString(impl.Importe.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                                xtw.WriteEndElement();
                            }
                        }
                        // Closes implocal:ImpuestosLocales after all retention entries and then
                        // all transfer entries.
                        xtw.WriteEndElement();
                    }
                    if (comprobante.Complemento.NominaEntity != null)
                    {
                        // Payroll 1.1 writes a single nomina:Nomina element. Dates are written as
                        // yyyy-MM-dd, so any time part of FechaPago and the other dates is
                        // dropped.
                        CFDLib.Entities.NominaEntity nom = comprobante.Complemento.NominaEntity;
                        xtw.WriteStartElement("nomina:Nomina");
                        // In payroll 1.1 only Version is trimmed. The other text values in this
                        // block are written as stored.
                        xtw.WriteStartAttribute("Version"); xtw.WriteString(nom.Version.Trim()); xtw.WriteEndAttribute();

                        if (!string.IsNullOrEmpty(nom.RegistroPatronal))
                        {
                            xtw.WriteStartAttribute("RegistroPatronal"); xtw.WriteString(nom.RegistroPatronal); xtw.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(nom.NumEmpleado))
                        {
                            xtw.WriteStartAttribute("NumEmpleado"); xtw.WriteString(nom.NumEmpleado); xtw.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(nom.Curp))
                        {
                            xtw.WriteStartAttribute("CURP"); xtw.WriteString(nom.Curp); xtw.WriteEndAttribute();
                        }
                        // TipoRegimen goes through ToString and is written unconditionally. If it
                        // is an enum, its member name is written.
                        xtw.WriteStartAttribute("TipoRegimen"); xtw.WriteString(nom.TipoRegimen.ToString()); xtw.WriteEndAttribute();
                        if (!string.IsNullOrEmpty(nom.NumSeguridadSocial))
                        {
                            xtw.WriteStartAttribute("NumSeguridadSocial"); xtw.WriteString(nom.NumSeguridadSocial); xtw.WriteEndAttribute();
                        }
                        xtw.WriteStartAttribute("FechaPago"); xtw.WriteString(nom.FechaPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("FechaInicialPago"); xtw.WriteString(nom.FechaInicialPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("FechaFinalPago"); xtw.WriteString(nom.FechaFinalPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                        // In 1.1, days paid follow the shared decimals, so 15 with two decimals is
                        // "15.00". The 1.2 block uses three decimals instead.
                        xtw.WriteStartAttribute("NumDiasPagados"); xtw.WriteString(nom.NumDiasPagados.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        if (!string.IsNullOrEmpty(nom.Departamento))
                        {
                            xtw.WriteStartAttribute("Departamento"); xtw.WriteString(nom.Departamento); xtw.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(nom.Clabe))
                        {
                            xtw.WriteStartAttribute("CLABE"); xtw.WriteString(nom.Clabe.ToString()); xtw.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(nom.Banco))
                        {
                            xtw.WriteStartAttribute("Banco"); xtw.WriteString(nom.Banco.ToString()); xtw.WriteEndAttribute();
                        }
                        xtw.WriteStartAttribute("FechaInicioRelLaboral"); xtw.WriteString(nom.FechaInicioRelLaboral.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                        // Antiguedad uses plain ToString, so it has no fixed number of decimals
                        // and is written even when zero.
                        xtw.WriteStartAttribute("Antiguedad"); xtw.WriteString(nom.Antiguedad.ToString()); xtw.WriteEndAttribute();
                        if (!string.IsNullOrEmpty(nom.Puesto))
                        {
                            xtw.WriteStartAttribute("Puesto"); xtw.WriteString(nom.Puesto); xtw.WriteEndAttribute();
                        }
                        if (!string.IsNullOrEmpty(nom.TipoContrato))
                        {
                            xtw.WriteStartAttribute("TipoContrato"); xtw.WriteString(nom.TipoContrato); xtw.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(nom.TipoJornada))
                        {
                            xtw.WriteStartAttribute("TipoJornada"); xtw.WriteString(nom.TipoJornada); xtw.WriteEndAttribute();
                        }

                        if (!string.IsNullOrEmpty(nom.PeriodicidadPago))
                        {
                            xtw.WriteStartAttribute("PeriodicidadPago"); xtw.WriteString(nom.PeriodicidadPago); xtw.WriteEndAttribute();
                        }
                        // The value is read from SalarioBaseCotApoor and written as
                        // SalarioBaseCotApor. Unlike 1.2, a zero salary is still written, as
                        // "0.00" with two decimals.
                        xtw.WriteStartAttribute("SalarioBaseCotApor"); xtw.WriteString(nom.SalarioBaseCotApoor.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        if (!string.IsNullOrEmpty(nom.RiesgoPuesto))
                        {
                            xtw.WriteStartAttribute("RiesgoPuesto"); xtw.WriteString(nom.RiesgoPuesto.ToString()); xtw.WriteEndAttribute();
                        }
                        xtw.WriteStartAttribute("SalarioDiarioIntegrado"); xtw.WriteString(nom.SalarioDiarioIntegrado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        //Empieza Bloque de percepciones
                        if (nom.PercepcionesEntity != null && nom.PercepcionesEntity.PersepcionEntity.Count > 0)
                        {
                            // The wrapper is written only when PercepcionesEntity holds at least
                            // one line. A non-null object with an empty PersepcionEntity list
                            // writes nothing, and a null list inside a non-null object throws on
                            // Count.
                            xtw.WriteStartElement("nomina:Percepciones");
                            xtw.WriteStartAttribute("TotalGravado"); xtw.WriteString(nom.PercepcionesEntity.TotalGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("TotalExento"); xtw.WriteString(nom.PercepcionesEntity.TotalExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            foreach (CFDLib.Entities.PercepcionEntity per in nom.PercepcionesEntity.PersepcionEntity)
                            {
                                xtw.WriteStartElement("nomina:Percepcion");
                                // TipoPercepcion is written through ToString. Clave and Concepto
                                // are skipped when null or empty, and both amounts use the shared
                                // decimals.
                                xtw.WriteStartAttribute("TipoPercepcion"); xtw.WriteString(per.TipoPercepcion.ToString()); xtw.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(per.Clave))
                                {
                                    xtw.WriteStartAttribute("Clave"); xtw.WriteString(per.Clave); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(per.Concepto))
                                {
                                    xtw.WriteStartAttribute("Concepto"); xtw.WriteString(per.Concepto); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("ImporteGravado"); xtw.WriteString(per.ImporteGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("ImporteExento"); xtw.WriteString(per.ImporteExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }
                        //Empieza bloque de deducciones
                        if (nom.DeduccionesEntity != null && nom.DeduccionesEntity.DeduccionEntity.Count > 0)
                        {
                            // Deductions follow the same pattern as perceptions: a non-empty
                            // DeduccionEntity list is required for the wrapper, and the two totals
                            // come before the lines.
                            xtw.WriteStartElement("nomina:Deducciones");
                            xtw.WriteStartAttribute("TotalGravado"); xtw.WriteString(nom.DeduccionesEntity.TotalGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("TotalExento"); xtw.WriteString(nom.DeduccionesEntity.TotalExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                            foreach (CFDLib.Entities.DeduccionEntity dec in nom.DeduccionesEntity.DeduccionEntity)
                            {
                                xtw.WriteStartElement("nomina:Deduccion");
                                xtw.WriteStartAttribute("TipoDeduccion"); xtw.WriteString(dec.TipoDeduccion.ToString()); xtw.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(dec.Clave))
                                {
                                    xtw.WriteStartAttribute("Clave"); xtw.WriteString(dec.Clave); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(dec.Concepto))
                                {
                                    xtw.WriteStartAttribute("Concepto"); xtw.WriteString(dec.Concepto); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("ImporteGravado"); xtw.WriteString(dec.ImporteGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("ImporteExento"); xtw.WriteString(dec.ImporteExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }
                        //Bloque Incapacidades
                        if (nom.IncapacidadEntity != null && nom.IncapacidadEntity.Count > 0)
                        {
                            // Incapacidades are written after the deductions and before the
                            // overtime, all inside the one nomina:Nomina element.
                            xtw.WriteStartElement("nomina:Incapacidades");
                            foreach (CFDLib.Entities.IncapacidadEntity inc in nom.IncapacidadEntity)
                            {
                                xtw.WriteStartElement("nomina:Incapacidad");
                                // In 1.1, DiasIncapacidad and Descuento use the shared decimal
                                // format, so 3 days with two decimals is written "3.00".
                                xtw.WriteStartAttribute("DiasIncapacidad"); xtw.WriteString(inc.DiasIncapacidad.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("TipoIncapacidad"); xtw.WriteString(inc.TipoIncapacidad.ToString()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("Descuento"); xtw.WriteString(inc.Descuento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }
                        //Bloque Horas Extras
                        if (nom.HorasExtraEntity != null && nom.HorasExtraEntity.Count > 0)
                        {
                            xtw.WriteStartElement("nomina:HorasExtras");
                            foreach (CFDLib.Entities.HoraExtraEntity hrx in nom.HorasExtraEntity)
                            {
                                // Each entry becomes a nomina:HorasExtra element inside the
                                // nomina:HorasExtras wrapper. Dias and HorasExtra use plain
                                // ToString.
                                xtw.WriteStartElement("nomina:HorasExtra");
                                xtw.WriteStartAttribute("Dias"); xtw.WriteString(hrx.Dias.ToString()); xtw.WriteEndAttribute();
                                // TipoHoras is written untrimmed. ImportePagado uses the shared
                                // decimals, so 350 with two decimals becomes "350.00".
                                xtw.WriteStartAttribute("TipoHoras"); xtw.WriteString(hrx.TipoHoras); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("HorasExtra"); xtw.WriteString(hrx.HorasExtra.ToString()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("ImportePagado"); xtw.WriteString(hrx.ImportePagado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }
                        // Closes nomina:Nomina. Its children appear in this order whenever
                        // present: Percepciones, Deducciones, Incapacidades and HorasExtras.
                        xtw.WriteEndElement();
                    }

                    if (comprobante.Complemento.NominaEntity12 != null)
                    {
                        // NominaEntity12 is enumerated, so each entry becomes its own
                        // nomina12:Nomina element inside the same cfdi:Complemento.
                        foreach (NominaEntity nom in comprobante.Complemento.NominaEntity12)
                        {
                            xtw.WriteStartElement("nomina12:Nomina");
                            xtw.WriteStartAttribute("Version"); xtw.WriteString(nom.Version.Trim()); xtw.WriteEndAttribute();
                            // Version and TipoNomina are required and trimmed. The three dates
                            // that follow keep only their date part.
                            xtw.WriteStartAttribute("TipoNomina"); xtw.WriteString(nom.TipoNomina.Trim()); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("FechaPago"); xtw.WriteString(nom.FechaPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("FechaInicialPago"); xtw.WriteString(nom.FechaInicialPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("FechaFinalPago"); xtw.WriteString(nom.FechaFinalPago.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            // Days paid always use three decimals, regardless of
                            // CantidadDecimales. For example, 15 becomes "15.000".
                            xtw.WriteStartAttribute("NumDiasPagados"); xtw.WriteString(nom.NumDiasPagados.ToString("N3").Replace(",", "")); xtw.WriteEndAttribute();
                            // The three payroll totals are left out when exactly zero. A
                            // TotalDeducciones of 0 gives no attribute rather than "0.00".
                            if (nom.TotalPercepciones != 0)
                            {
                                // With two decimals, a TotalPercepciones of 8500 is written
                                // "8500.00". The same zero test applies to deductions and other
                                // payments.
                                xtw.WriteStartAttribute("TotalPercepciones"); xtw.WriteString(nom.TotalPercepciones.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            }
                            if (nom.TotalDeducciones != 0)
                            {
                                xtw.WriteStartAttribute("TotalDeducciones"); xtw.WriteString(nom.TotalDeducciones.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            }
                            if (nom.TotalOtrosPagos != 0)
                            {
                                xtw.WriteStartAttribute("TotalOtrosPagos"); xtw.WriteString(nom.TotalOtrosPagos.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            }

                            // The payroll issuer element is optional. When present, Curp,
                            // RegistroPatronal and RfcPatronOrigen are each skipped when null or
                            // empty.
                            if (nom.Emisor != null)
                            {
                                xtw.WriteStartElement("nomina12:Emisor");
                                if (!string.IsNullOrEmpty(nom.Emisor.Curp))
                                {
                                    xtw.WriteStartAttribute("Curp"); xtw.WriteString(nom.Emisor.Curp); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Emisor.RegistroPatronal))
                                {
                                    xtw.WriteStartAttribute("RegistroPatronal"); xtw.WriteString(nom.Emisor.RegistroPatronal); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Emisor.RfcPatronOrigen))
                                {
                                    xtw.WriteStartAttribute("RfcPatronOrigen"); xtw.WriteString(nom.Emisor.RfcPatronOrigen); xtw.WriteEndAttribute();
                                }
                                if (nom.Emisor.EntidadSNCF != null)
                                {
                                    xtw.WriteStartElement("nomina12:EntidadSNCF");
                                    xtw.WriteStartAttribute("OrigenRecurso"); xtw.WriteString(nom.Emisor.EntidadSNCF.OrigenRecurso.Trim()); xtw.WriteEndAttribute();
                                    // OrigenRecurso is required and trimmed. MontoRecursoPropio is
                                    // written unconditionally with the shared decimals, zero
                                    // included.
                                    xtw.WriteStartAttribute("MontoRecursoPropio"); xtw.WriteString(nom.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            // The payroll receiver element is optional. When it is present,
                            // several of its attributes are required, as listed below.
                            if (nom.Receptor != null)
                            {
                                xtw.WriteStartElement("nomina12:Receptor");
                                if (!string.IsNullOrEmpty(nom.Receptor.Curp))
                                {
                                    xtw.WriteStartAttribute("Curp"); xtw.WriteString(nom.Receptor.Curp.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Receptor.NumSeguridadSocial))
                                {
                                    xtw.WriteStartAttribute("NumSeguridadSocial"); xtw.WriteString(nom.Receptor.NumSeguridadSocial.Trim()); xtw.WriteEndAttribute();
                                }

                                // FechaInicioRelLaboral, Antigüedad, TipoContrato, TipoRegimen,
                                // NumEmpleado, PeriodicidadPago and ClaveEntFed are written
                                // without an empty test. Antigüedad, TipoRegimen and ClaveEntFed
                                // must also be non-null, because they are trimmed.
                                xtw.WriteStartAttribute("FechaInicioRelLaboral"); xtw.WriteString(nom.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("Antigüedad"); xtw.WriteString(nom.Receptor.Antigüedad.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("TipoContrato"); xtw.WriteString(nom.Receptor.TipoContrato); xtw.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(nom.Receptor.Sindicalizado))
                                {
                                    xtw.WriteStartAttribute("Sindicalizado"); xtw.WriteString(nom.Receptor.Sindicalizado); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Receptor.TipoJornada))
                                {
                                    xtw.WriteStartAttribute("TipoJornada"); xtw.WriteString(nom.Receptor.TipoJornada.Trim()); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("TipoRegimen"); xtw.WriteString(nom.Receptor.TipoRegimen.Trim()); xtw.WriteEndAttribute();
                                // NumEmpleado, like TipoContrato and PeriodicidadPago, is written
                                // as stored, without Trim.
                                xtw.WriteStartAttribute("NumEmpleado"); xtw.WriteString(nom.Receptor.NumEmpleado); xtw.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(nom.Receptor.Departamento))
                                {
                                    xtw.WriteStartAttribute("Departamento"); xtw.WriteString(nom.Receptor.Departamento); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Receptor.Puesto))
                                {
                                    xtw.WriteStartAttribute("Puesto"); xtw.WriteString(nom.Receptor.Puesto); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Receptor.RiesgoPuesto))
                                {
                                    xtw.WriteStartAttribute("RiesgoPuesto"); xtw.WriteString(nom.Receptor.RiesgoPuesto.Trim()); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("PeriodicidadPago"); xtw.WriteString(nom.Receptor.PeriodicidadPago); xtw.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(nom.Receptor.Banco))
                                {
                                    xtw.WriteStartAttribute("Banco"); xtw.WriteString(nom.Receptor.Banco.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(nom.Receptor.CuentaBancaria))
                                {
                                    xtw.WriteStartAttribute("CuentaBancaria"); xtw.WriteString(nom.Receptor.CuentaBancaria.Trim()); xtw.WriteEndAttribute();
                                }
                                // Both salaries are left out when zero. With two decimals, 450.5
                                // is written "450.50".
                                if (nom.Receptor.SalarioBaseCotApor != 0)
                                {
                                    xtw.WriteStartAttribute("SalarioBaseCotApor"); xtw.WriteString(nom.Receptor.SalarioBaseCotApor.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (nom.Receptor.SalarioDiarioIntegrado != 0)
                                {
                                    xtw.WriteStartAttribute("SalarioDiarioIntegrado"); xtw.WriteString(nom.Receptor.SalarioDiarioIntegrado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("ClaveEntFed"); xtw.WriteString(nom.Receptor.ClaveEntFed.Trim()); xtw.WriteEndAttribute();

                                if (nom.Receptor.SubContrataciones != null && nom.Receptor.SubContrataciones.Count > 0)
                                {
                                    foreach (SubContratacionEntity sub in nom.Receptor.SubContrataciones)
                                    {
                                        xtw.WriteStartElement("nomina12:SubContratacion");
                                        xtw.WriteStartAttribute("RfcLabora"); xtw.WriteString(sub.RfcLabora.Trim()); xtw.WriteEndAttribute();
                                        // Each SubContratacion becomes a child of
                                        // nomina12:Receptor. With two decimals, 100 is written
                                        // "100.00".
                                        xtw.WriteStartAttribute("PorcentajeTiempo"); xtw.WriteString(sub.PorcentajeTiempo.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteEndElement();
                                    }
                                }

                                // Closes nomina12:Receptor after its attributes and any
                                // SubContratacion children.
                                xtw.WriteEndElement();
                            }
                            // Percepciones is written only with a non-empty list. TotalSueldos,
                            // TotalSeparacionIndemnizacion and TotalJubilacionPensionRetiro are
                            // left out when zero, while TotalGravado and TotalExento are always
                            // written.
                            if (nom.Percepciones != null && nom.Percepciones.Percepciones.Count > 0)
                            {
                                // Attributes of nomina12:Percepciones must all be written before
                                // the first nomina12:Percepcion child opens, so the totals come
                                // first.
                                xtw.WriteStartElement("nomina12:Percepciones");
                                if (nom.Percepciones.TotalSueldos != 0)
                                {
                                    xtw.WriteStartAttribute("TotalSueldos"); xtw.WriteString(nom.Percepciones.TotalSueldos.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (nom.Percepciones.TotalSeparacionIndemnizacion != 0)
                                {
                                    xtw.WriteStartAttribute("TotalSeparacionIndemnizacion"); xtw.WriteString(nom.Percepciones.TotalSeparacionIndemnizacion.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (nom.Percepciones.TotalJubilacionPensionRetiro != 0)
                                {
                                    xtw.WriteStartAttribute("TotalJubilacionPensionRetiro"); xtw.WriteString(nom.Percepciones.TotalJubilacionPensionRetiro.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("TotalGravado"); xtw.WriteString(nom.Percepciones.TotalGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("TotalExento"); xtw.WriteString(nom.Percepciones.TotalExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                // Each perception line becomes one nomina12:Percepcion with four
                                // attributes, followed by its optional nested children.
                                foreach (PercepcionEntity p in nom.Percepciones.Percepciones)
                                {
                                    xtw.WriteStartElement("nomina12:Percepcion");
                                    xtw.WriteStartAttribute("TipoPercepcion"); xtw.WriteString(p.TipoPercepcion.ToString()); xtw.WriteEndAttribute();
                                    // In payroll 1.2, Clave and Concepto are written
                                    // unconditionally. The 1.1 block above skips them when empty.
                                    xtw.WriteStartAttribute("Clave"); xtw.WriteString(p.Clave); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Concepto"); xtw.WriteString(p.Concepto); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("ImporteGravado"); xtw.WriteString(p.ImporteGravado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("ImporteExento"); xtw.WriteString(p.ImporteExento.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();


                                    // AccionesOTitulos and HorasExtra are children of the current
                                    // nomina12:Percepcion, so they are written before that
                                    // Percepcion is closed.
                                    if (p.AccionesOTitulos != null)
                                    {
                                        xtw.WriteStartElement("nomina12:AccionesOTitulos");
                                        // Both share values use the shared decimals. With two
                                        // decimals, 120 becomes "120.00".
                                        xtw.WriteStartAttribute("ValorMercado"); xtw.WriteString(p.AccionesOTitulos.ValorMercado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteStartAttribute("PrecioAlOtorgarse"); xtw.WriteString(p.AccionesOTitulos.PrecioAlOtorgarse.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteEndElement();
                                    }
                                    if (p.HorasExtra != null && p.HorasExtra.Count > 0)
                                    {
                                        foreach (HorasExtraEntity ht in p.HorasExtra)
                                        {
                                            xtw.WriteStartElement("nomina12:HorasExtra");
                                            xtw.WriteStartAttribute("Dias"); xtw.WriteString(ht.Dias.ToString()); xtw.WriteEndAttribute();
                                            xtw.WriteStartAttribute("TipoHoras"); xtw.WriteString(ht.TipoHoras); xtw.WriteEndAttribute();
                                            xtw.WriteStartAttribute("HorasExtra"); xtw.WriteString(ht.HorasExtra.ToString()); xtw.WriteEndAttribute();
                                            xtw.WriteStartAttribute("ImportePagado"); xtw.WriteString(ht.ImportePagado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                            xtw.WriteEndElement();
                                        }
                                    }
                                    // Closes the current nomina12:Percepcion after any
                                    // AccionesOTitulos and HorasExtra children.
                                    xtw.WriteEndElement();
                                }
                                // JubilacionPensionRetiro and SeparacionIndemnizacion come after
                                // all Percepcion lines, still inside nomina12:Percepciones.
                                if (nom.Percepciones.JubilacionPensionRetiro != null)
                                {
                                    xtw.WriteStartElement("nomina12:JubilacionPensionRetiro");
                                    // TotalUnaExhibicion, TotalParcialidad and MontoDiario are
                                    // left out when zero. The two income values that follow are
                                    // written even when zero.
                                    if (nom.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                    {
                                        xtw.WriteStartAttribute("TotalUnaExhibicion"); xtw.WriteString(nom.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    if (nom.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                    {
                                        xtw.WriteStartAttribute("TotalParcialidad"); xtw.WriteString(nom.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    if (nom.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                    {
                                        xtw.WriteStartAttribute("MontoDiario"); xtw.WriteString(nom.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    xtw.WriteStartAttribute("IngresoAcumulable"); xtw.WriteString(nom.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("IngresoNoAcumulable"); xtw.WriteString(nom.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                if (nom.Percepciones.SeparacionIndemnizacion != null)
                                {
                                    xtw.WriteStartElement("nomina12:SeparacionIndemnizacion");
                                    // TotalPagado, UltimoSueldoMensOrd and both income values are
                                    // written unconditionally with the shared decimals.
                                    xtw.WriteStartAttribute("TotalPagado"); xtw.WriteString(nom.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    // NumAñosServicio uses plain ToString rather than the shared
                                    // decimal format, so it keeps whatever digits the stored value
                                    // has.
                                    xtw.WriteStartAttribute("NumAñosServicio"); xtw.WriteString(nom.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("UltimoSueldoMensOrd"); xtw.WriteString(nom.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("IngresoAcumulable"); xtw.WriteString(nom.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("IngresoNoAcumulable"); xtw.WriteString(nom.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                // Closes nomina12:Percepciones after the lines and the two
                                // optional summary elements.
                                xtw.WriteEndElement();
                            }
                            if (nom.Deducciones != null && nom.Deducciones.Deducciones.Count > 0)
                            {
                                xtw.WriteStartElement("nomina12:Deducciones");
                                // The two deduction totals are left out when zero. Unlike 1.1, no
                                // TotalGravado or TotalExento is written here.
                                if (nom.Deducciones.TotalOtrasDeducciones != 0)
                                {
                                    xtw.WriteStartAttribute("TotalOtrasDeducciones"); xtw.WriteString(nom.Deducciones.TotalOtrasDeducciones.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                if (nom.Deducciones.TotalImpuestosRetenidos != 0)
                                {
                                    xtw.WriteStartAttribute("TotalImpuestosRetenidos"); xtw.WriteString(nom.Deducciones.TotalImpuestosRetenidos.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                }
                                foreach (DeduccionEntity d in nom.Deducciones.Deducciones)
                                {
                                    xtw.WriteStartElement("nomina12:Deduccion");
                                    xtw.WriteStartAttribute("TipoDeduccion"); xtw.WriteString(d.TipoDeduccion.ToString()); xtw.WriteEndAttribute();
                                    // In 1.2 deductions, Clave and Concepto are written
                                    // unconditionally and untrimmed, followed by one Importe
                                    // instead of the 1.1 gravado and exento pair.
                                    xtw.WriteStartAttribute("Clave"); xtw.WriteString(d.Clave); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Concepto"); xtw.WriteString(d.Concepto); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Importe"); xtw.WriteString(d.Importe.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            if (nom.OtrosPagos != null && nom.OtrosPagos.Count > 0)
                            {
                                xtw.WriteStartElement("nomina12:OtrosPagos");
                                foreach (OtroPagoEntity otp in nom.OtrosPagos)
                                {
                                    xtw.WriteStartElement("nomina12:OtroPago");
                                    xtw.WriteStartAttribute("TipoOtroPago"); xtw.WriteString(otp.TipoOtroPago.ToString()); xtw.WriteEndAttribute();
                                    // Clave and Concepto go through ToString, so a null value
                                    // throws.
                                    xtw.WriteStartAttribute("Clave"); xtw.WriteString(otp.Clave.ToString()); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Concepto"); xtw.WriteString(otp.Concepto.ToString()); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Importe"); xtw.WriteString(otp.Importe.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();

                                    // SubsidioAlEmpleo and CompensacionSaldosAFavor are nested in
                                    // their OtroPago. Each is written only when its object is
                                    // present.
                                    if (otp.SubsidioAlEmpleo != null)
                                    {
                                        xtw.WriteStartElement("nomina12:SubsidioAlEmpleo");
                                        xtw.WriteStartAttribute("SubsidioCausado"); xtw.WriteString(otp.SubsidioAlEmpleo.SubsidioCausado.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteEndElement();
                                    }
                                    if (otp.CompensacionSaldosAFavor != null)
                                    {
                                        xtw.WriteStartElement("nomina12:CompensacionSaldosAFavor");
                                        xtw.WriteStartAttribute("SaldoAFavor"); xtw.WriteString(otp.CompensacionSaldosAFavor.SaldoAFavor.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        // Año uses plain ToString, so it gets no fixed decimals.
                                        // SaldoAFavor and RemanenteSalFav use the shared format.
                                        xtw.WriteStartAttribute("Año"); xtw.WriteString(otp.CompensacionSaldosAFavor.Año.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteStartAttribute("RemanenteSalFav"); xtw.WriteString(otp.CompensacionSaldosAFavor.RemanenteSalFav.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                        xtw.WriteEndElement();
                                    }
                                    // Closes the current nomina12:OtroPago after its optional
                                    // subsidy and compensation children.
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            if (nom.Incapacidades != null && nom.Incapacidades.Count > 0)
                            {
                                xtw.WriteStartElement("nomina12:Incapacidades");
                                foreach (IncapacidadEntity inc in nom.Incapacidades)
                                {
                                    xtw.WriteStartElement("nomina12:Incapacidad");
                                    // In 1.2, DiasIncapacidad uses plain ToString. The 1.1 block
                                    // formats it with the shared decimals.
                                    xtw.WriteStartAttribute("DiasIncapacidad"); xtw.WriteString(inc.DiasIncapacidad.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                                    // TipoIncapacidad is written through ToString and is required
                                    // for each entry.
                                    xtw.WriteStartAttribute("TipoIncapacidad"); xtw.WriteString(inc.TipoIncapacidad.ToString()); xtw.WriteEndAttribute();
                                    // ImporteMonetario is left out when zero.
                                    if (inc.ImporteMonetario != 0)
                                    {
                                        xtw.WriteStartAttribute("ImporteMonetario"); xtw.WriteString(inc.ImporteMonetario.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }

                            // Closes this entry's nomina12:Nomina. Its children appear in this
                            // order whenever present: Emisor, Receptor, Percepciones, Deducciones,
                            // OtrosPagos and Incapacidades.
                            xtw.WriteEndElement();
                        }
                    }

                    if (comprobante.Complemento.NotariosPublicosEntity != null)
                    {
                        CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity np = comprobante.Complemento.NotariosPublicosEntity;
                        xtw.WriteStartElement("notariospublicos:NotariosPublicos");
                        // Version is required and trimmed, and it is the only attribute of
                        // notariospublicos:NotariosPublicos.
                        xtw.WriteStartAttribute("Version"); xtw.WriteString(np.Version.Trim()); xtw.WriteEndAttribute();

                        // DescInmuebles is always written once NotariosPublicos is present. With
                        // no entries it is an empty element.
                        xtw.WriteStartElement("notariospublicos:DescInmuebles");
                        if (np.DescInmuebles != null && np.DescInmuebles.Count > 0)
                        {
                            foreach (DescInmueble desin in np.DescInmuebles)
                            {
                                xtw.WriteStartElement("notariospublicos:DescInmueble");
                                // Every property attribute is optional. An entry with all fields
                                // null or empty writes a bare DescInmueble element.
                                if (!string.IsNullOrEmpty(desin.TipoInmueble))
                                {
                                    xtw.WriteStartAttribute("TipoInmueble"); xtw.WriteString(desin.TipoInmueble.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Calle))
                                {
                                    xtw.WriteStartAttribute("Calle"); xtw.WriteString(desin.Calle.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.NoExterior))
                                {
                                    xtw.WriteStartAttribute("NoExterior"); xtw.WriteString(desin.NoExterior.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.NoInterior))
                                {
                                    xtw.WriteStartAttribute("NoInterior"); xtw.WriteString(desin.NoInterior.Trim()); xtw.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(desin.Colonia))
                                {
                                    xtw.WriteStartAttribute("Colonia"); xtw.WriteString(desin.Colonia.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Localidad))
                                {
                                    xtw.WriteStartAttribute("Localidad"); xtw.WriteString(desin.Localidad.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Referencia))
                                {
                                    xtw.WriteStartAttribute("Referencia"); xtw.WriteString(desin.Referencia.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Municipio))
                                {
                                    xtw.WriteStartAttribute("Municipio"); xtw.WriteString(desin.Municipio.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Estado))
                                {
                                    xtw.WriteStartAttribute("Estado"); xtw.WriteString(desin.Estado.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.Pais))
                                {
                                    xtw.WriteStartAttribute("Pais"); xtw.WriteString(desin.Pais.Trim()); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(desin.CodigoPostal))
                                {
                                    xtw.WriteStartAttribute("CodigoPostal"); xtw.WriteString(desin.CodigoPostal.Trim()); xtw.WriteEndAttribute();
                                }
                                xtw.WriteEndElement();
                            }
                        }
                        // Closes DescInmuebles. The four data groups follow it as siblings inside
                        // NotariosPublicos.
                        xtw.WriteEndElement();

                        // DatosOperacion, DatosNotario, DatosEnajenante and DatosAdquiriente each
                        // appear only when their object is set, and always in this order after
                        // DescInmuebles.
                        if (np.DatosOeracion != null)
                        {
                            xtw.WriteStartElement("notariospublicos:DatosOperacion");
                            // Convert.ToString returns an empty string for null, so
                            // NumInstrumentoNotarial is left out only when it is null. Any other
                            // value is written, including 0 for a numeric type. The same holds for
                            // NumNotaria below.
                            if (!string.IsNullOrEmpty(Convert.ToString(np.DatosOeracion.NumInstrumentoNotarial)))
                            {
                                xtw.WriteStartAttribute("NumInstrumentoNotarial"); xtw.WriteString(Convert.ToString(np.DatosOeracion.NumInstrumentoNotarial)); xtw.WriteEndAttribute();
                            }
                            // FechaInstNotarial is written unconditionally with its date part
                            // only. The three amounts use the shared decimals and are written even
                            // when zero.
                            xtw.WriteStartAttribute("FechaInstNotarial"); xtw.WriteString(np.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("MontoOperacion"); xtw.WriteString(np.DatosOeracion.MontoOperacion.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("Subtotal"); xtw.WriteString(np.DatosOeracion.Subtotal.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("IVA"); xtw.WriteString(np.DatosOeracion.IVA.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                            xtw.WriteEndElement();
                        }

                        if (np.DatosNotario != null)
                        {
                            xtw.WriteStartElement("notariospublicos:DatosNotario");
                            // The notary's CURP, EntidadFederativa and Adscripcion are each
                            // skipped when null or empty, and are written untrimmed when present.
                            if (!string.IsNullOrEmpty(np.DatosNotario.CURP))
                            {
                                xtw.WriteStartAttribute("CURP"); xtw.WriteString(np.DatosNotario.CURP); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(Convert.ToString(np.DatosNotario.NumNotaria)))
                            {
                                xtw.WriteStartAttribute("NumNotaria"); xtw.WriteString(Convert.ToString(np.DatosNotario.NumNotaria)); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(np.DatosNotario.EntidadFederativa))
                            {
                                xtw.WriteStartAttribute("EntidadFederativa"); xtw.WriteString(np.DatosNotario.EntidadFederativa); xtw.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(np.DatosNotario.Adscripcion))
                            {
                                xtw.WriteStartAttribute("Adscripcion"); xtw.WriteString(np.DatosNotario.Adscripcion); xtw.WriteEndAttribute();
                            }
                            xtw.WriteEndElement();
                        }
                        if (np.DatosEnajenante != null)
                        {
                            xtw.WriteStartElement("notariospublicos:DatosEnajenante");
                            // The seller's CoproSocConyugalE is always written and falls back to
                            // "No" when empty. The buyer's attribute further down is simply left
                            // out when empty.
                            xtw.WriteStartAttribute("CoproSocConyugalE");
                            if (!string.IsNullOrEmpty(np.DatosEnajenante.CoproSocConyugalE))
                            {
                                xtw.WriteString(np.DatosEnajenante.CoproSocConyugalE);
                            }
                            else
                            {
                                xtw.WriteString("No");
                            }
                            xtw.WriteEndAttribute();
                            // The single-seller element is optional, and each of its name and
                            // identifier attributes is skipped when null or empty.
                            if (np.DatosEnajenante.DatosUnEnajenante != null)
                            {
                                xtw.WriteStartElement("notariospublicos:DatosUnEnajenante");
                                if (!string.IsNullOrEmpty(np.DatosEnajenante.DatosUnEnajenante.Nombre))
                                {
                                    xtw.WriteStartAttribute("Nombre"); xtw.WriteString(np.DatosEnajenante.DatosUnEnajenante.Nombre); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                {
                                    xtw.WriteStartAttribute("ApellidoPaterno"); xtw.WriteString(np.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                {
                                    xtw.WriteStartAttribute("ApellidoMaterno"); xtw.WriteString(np.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosEnajenante.DatosUnEnajenante.RFC))
                                {
                                    xtw.WriteStartAttribute("RFC"); xtw.WriteString(np.DatosEnajenante.DatosUnEnajenante.RFC); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosEnajenante.DatosUnEnajenante.CURP))
                                {
                                    xtw.WriteStartAttribute("CURP"); xtw.WriteString(np.DatosEnajenante.DatosUnEnajenante.CURP); xtw.WriteEndAttribute();
                                }
                                xtw.WriteEndElement();
                            }
                            // The co-owner list gets a wrapper element only when it has entries;
                            // each entry is one DatosEnajenanteCopSC.
                            if (np.DatosEnajenante.DatosEnajenanteCopSC != null && np.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                            {
                                // The wrapper name is plural, DatosEnajenantesCopSC, while each
                                // entry inside uses the singular DatosEnajenanteCopSC.
                                xtw.WriteStartElement("notariospublicos:DatosEnajenantesCopSC");
                                foreach (DatosEnajenanteCopSC dte in np.DatosEnajenante.DatosEnajenanteCopSC)
                                {
                                    xtw.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");
                                    if (!string.IsNullOrEmpty(dte.Nombre))
                                    {
                                        xtw.WriteStartAttribute("Nombre"); xtw.WriteString(dte.Nombre); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(dte.ApellidoPaterno))
                                    {
                                        xtw.WriteStartAttribute("ApellidoPaterno"); xtw.WriteString(dte.ApellidoPaterno); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(dte.ApellidoMaterno))
                                    {
                                        xtw.WriteStartAttribute("ApellidoMaterno"); xtw.WriteString(dte.ApellidoMaterno); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(dte.RFC))
                                    {
                                        xtw.WriteStartAttribute("RFC"); xtw.WriteString(dte.RFC); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(dte.CURP))
                                    {
                                        xtw.WriteStartAttribute("CURP"); xtw.WriteString(dte.CURP); xtw.WriteEndAttribute();
                                    }
                                    // A formatted number is never an empty string, so Porcentaje
                                    // is always written. With two decimals, 50 becomes "50.00".
                                    if (!string.IsNullOrEmpty(dte.Porcentaje.ToString(CantidadDecimalesFormated).Replace(",", "")))
                                    {
                                        xtw.WriteStartAttribute("Porcentaje"); xtw.WriteString(dte.Porcentaje.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }

                            xtw.WriteEndElement();
                        }

                        if (np.DatosAdquiriente != null)
                        {
                            xtw.WriteStartElement("notariospublicos:DatosAdquiriente");
                            // For the buyer, CoproSocConyugalE is written only when it has text.
                            // The seller's block above falls back to "No" instead.
                            if (!string.IsNullOrEmpty(np.DatosAdquiriente.CoproSocConyugalE))
                            {
                                xtw.WriteStartAttribute("CoproSocConyugalE"); xtw.WriteString(np.DatosAdquiriente.CoproSocConyugalE); xtw.WriteEndAttribute();
                            }
                            if (np.DatosAdquiriente.DatosUnAdquiriente != null)
                            {
                                xtw.WriteStartElement("notariospublicos:DatosUnAdquiriente");
                                if (!string.IsNullOrEmpty(np.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                {
                                    xtw.WriteStartAttribute("Nombre"); xtw.WriteString(np.DatosAdquiriente.DatosUnAdquiriente.Nombre); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                {
                                    xtw.WriteStartAttribute("ApellidoPaterno"); xtw.WriteString(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                {
                                    xtw.WriteStartAttribute("ApellidoMaterno"); xtw.WriteString(np.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                {
                                    xtw.WriteStartAttribute("RFC"); xtw.WriteString(np.DatosAdquiriente.DatosUnAdquiriente.RFC); xtw.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(np.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                {
                                    xtw.WriteStartAttribute("CURP"); xtw.WriteString(np.DatosAdquiriente.DatosUnAdquiriente.CURP); xtw.WriteEndAttribute();
                                }
                                xtw.WriteEndElement();
                            }
                            // The buyer's co-owner entries follow the seller's pattern: a plural
                            // wrapper, one singular element per entry, and Porcentaje on each
                            // entry.
                            if (np.DatosAdquiriente.DatosAdquirientesCopSC != null && np.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                            {
                                xtw.WriteStartElement("notariospublicos:DatosAdquirientesCopSC");
                                foreach (DatosAdquirientesCopSC daq in np.DatosAdquiriente.DatosAdquirientesCopSC)
                                {
                                    xtw.WriteStartElement("notariospublicos:DatosAdquirienteCopSC");

                                    if (!string.IsNullOrEmpty(daq.Nombre))
                                    {
                                        xtw.WriteStartAttribute("Nombre"); xtw.WriteString(daq.Nombre); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(daq.ApellidoPaterno))
                                    {
                                        xtw.WriteStartAttribute("ApellidoPaterno"); xtw.WriteString(daq.ApellidoPaterno); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(daq.ApellidoMaterno))
                                    {
                                        xtw.WriteStartAttribute("ApellidoMaterno"); xtw.WriteString(daq.ApellidoMaterno); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(daq.RFC))
                                    {
                                        xtw.WriteStartAttribute("RFC"); xtw.WriteString(daq.RFC); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(daq.CURP))
                                    {
                                        xtw.WriteStartAttribute("CURP"); xtw.WriteString(daq.CURP); xtw.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(daq.Porcentaje.ToString(CantidadDecimalesFormated).Replace(",", "")))
                                    {
                                        xtw.WriteStartAttribute("Porcentaje"); xtw.WriteString(daq.Porcentaje.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                                    }

                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            xtw.WriteEndElement();
                        }



                        // Closes notariospublicos:NotariosPublicos after DescInmuebles and
                        // whichever data groups are set.
                        xtw.WriteEndElement();
                    }

                    // In the used-vehicle complement, claveVehicular, marca, tipo and modelo are
                    // always written and are not trimmed.
                    if (comprobante.Complemento.VehiculoUsado != null)
                    {
                        VehiculoUsadoEntity vue = comprobante.Complemento.VehiculoUsado;
                        xtw.WriteStartElement("vehiculousado:VehiculoUsado");
                        xtw.WriteStartAttribute("Version"); xtw.WriteString(vue.Version.Trim()); xtw.WriteEndAttribute();
                        // Both amounts and valor use the shared decimals and are written even when
                        // zero. With two decimals, 85000 becomes "85000.00".
                        xtw.WriteStartAttribute("montoAdquisicion"); xtw.WriteString(vue.MontoAdquisicion.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("montoEnajenacion"); xtw.WriteString(vue.MontoEnajenacion.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("claveVehicular"); xtw.WriteString(vue.ClaveVehicular); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("marca"); xtw.WriteString(vue.Marca); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("tipo"); xtw.WriteString(vue.Tipo); xtw.WriteEndAttribute();
                        xtw.WriteStartAttribute("modelo"); xtw.WriteString(vue.Modelo); xtw.WriteEndAttribute();
                        if (string.IsNullOrEmpty(vue.NumeroMotor) == false)
                        {
                            xtw.WriteStartAttribute("numeroMotor"); xtw.WriteString(vue.NumeroMotor); xtw.WriteEndAttribute();
                        }
                        if (string.IsNullOrEmpty(vue.NumeroSerie) == false)
                        {
                            xtw.WriteStartAttribute("numeroSerie"); xtw.WriteString(vue.NumeroSerie); xtw.WriteEndAttribute();
                        }
                        if (string.IsNullOrEmpty(vue.NIV) == false)
                        {
                            xtw.WriteStartAttribute("NIV"); xtw.WriteString(vue.NIV); xtw.WriteEndAttribute();
                        }
                        xtw.WriteStartAttribute("valor"); xtw.WriteString(vue.Valor.ToString(CantidadDecimalesFormated).Replace(",", "")); xtw.WriteEndAttribute();
                        // InformacionAduanera appears only when AduanaNumero is set. Its fecha
                        // keeps only the date part.
                        if (string.IsNullOrEmpty(vue.AduanaNumero) == false)
                        {
                            xtw.WriteStartElement("vehiculousado:InformacionAduanera");
                            xtw.WriteStartAttribute("numero"); xtw.WriteString(vue.AduanaNumero); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("fecha"); xtw.WriteString(vue.AduanaFecha.ToString("yyyy-MM-dd")); xtw.WriteEndAttribute();
                            if (string.IsNullOrEmpty(vue.Aduana) == false)
                            {
                                xtw.WriteStartAttribute("aduana"); xtw.WriteString(vue.Aduana); xtw.WriteEndAttribute();
                            }
                            xtw.WriteEndElement();
                        }
                        // Closes vehiculousado:VehiculoUsado, with any customs element inside it.
                        xtw.WriteEndElement();
                    }

                    if (comprobante.Complemento.ServiciosParcialesContruccion != null)
                    {
                        // ServiciosParcialesContruccion is a list, and each entry writes its own
                        // parcialesconstruccion element.
                        foreach (CLS_ServiciosParcialesEntity sp in comprobante.Complemento.ServiciosParcialesContruccion)
                        {
                            xtw.WriteStartElement("servicioparcial:parcialesconstruccion");
                            xtw.WriteStartAttribute("Version"); xtw.WriteString(sp.Version.Trim()); xtw.WriteEndAttribute();
                            // Version and NumPerLicoAut are required and trimmed for each entry.
                            xtw.WriteStartAttribute("NumPerLicoAut"); xtw.WriteString(sp.NumPerLicoAut.Trim()); xtw.WriteEndAttribute();
                            // Only sp.Inmueble decides here, because the enclosing loop already
                            // runs over a non-null list. A null Inmueble writes
                            // parcialesconstruccion with its two attributes and no child.
                            if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null && sp.Inmueble != null)
                            {
                                xtw.WriteStartElement("servicioparcial:Inmueble");
                                // Calle, Municipio, Estado and CodigoPostal of the property are
                                // required. The other address fields are skipped when empty.
                                xtw.WriteStartAttribute("Calle"); xtw.WriteString(sp.Inmueble.Calle.Trim()); xtw.WriteEndAttribute();
                                if (string.IsNullOrEmpty(sp.Inmueble.NoExterior) == false)
                                {
                                    xtw.WriteStartAttribute("NoExterior"); xtw.WriteString(sp.Inmueble.NoExterior.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(sp.Inmueble.NoInterior) == false)
                                {
                                    xtw.WriteStartAttribute("NoInterior"); xtw.WriteString(sp.Inmueble.NoInterior.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(sp.Inmueble.Colonia) == false)
                                {
                                    xtw.WriteStartAttribute("Colonia"); xtw.WriteString(sp.Inmueble.Colonia.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(sp.Inmueble.Localidad) == false)
                                {
                                    xtw.WriteStartAttribute("Localidad"); xtw.WriteString(sp.Inmueble.Localidad.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(sp.Inmueble.Referencia) == false)
                                {
                                    xtw.WriteStartAttribute("Referencia"); xtw.WriteString(sp.Inmueble.Referencia.Trim()); xtw.WriteEndAttribute();
                                }
                                xtw.WriteStartAttribute("Municipio"); xtw.WriteString(sp.Inmueble.Municipio.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("Estado"); xtw.WriteString(sp.Inmueble.Estado.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteStartAttribute("CodigoPostal"); xtw.WriteString(sp.Inmueble.CodigoPostal.Trim()); xtw.WriteEndAttribute();
                                xtw.WriteEndElement();
                            }
                            // Closes the entry's parcialesconstruccion element. The next entry, if
                            // any, starts a sibling.
                            xtw.WriteEndElement();
                        }
                    }
                    if (comprobante.Complemento.ComercioExteriorConstruccion != null)
                    {
                        // Each foreign-trade entry writes a complete cce:ComercioExterior element
                        // with its own Receptor and Mercancias.
                        foreach (CLS_ComercioExteriorEntity cce in comprobante.Complemento.ComercioExteriorConstruccion)
                        {
                            xtw.WriteStartElement("cce:ComercioExterior");
                            xtw.WriteStartAttribute("Version"); xtw.WriteString(cce.Version.Trim()); xtw.WriteEndAttribute();
                            // Version and TipoOperacion are required and trimmed. The text
                            // attributes after them are skipped when null or empty.
                            xtw.WriteStartAttribute("TipoOperacion"); xtw.WriteString(cce.TipoOperacion.Trim()); xtw.WriteEndAttribute();
                            if (string.IsNullOrEmpty(cce.ClaveDePedimento) == false)
                            {
                                xtw.WriteStartAttribute("ClaveDePedimento"); xtw.WriteString(cce.ClaveDePedimento.Trim()); xtw.WriteEndAttribute();
                            }
                            // CertificadoOrigen and Subdivision are tested only against null. Any
                            // set value is written, zero included.
                            if (cce.CertificadoOrigen != null)
                            {
                                xtw.WriteStartAttribute("CertificadoOrigen"); xtw.WriteString(cce.CertificadoOrigen.ToString()); xtw.WriteEndAttribute();
                            }
                            if (string.IsNullOrEmpty(cce.NumCertificadoOrigen) == false)
                            {
                                xtw.WriteStartAttribute("NumCertificadoOrigen"); xtw.WriteString(cce.NumCertificadoOrigen.Trim()); xtw.WriteEndAttribute();
                            }
                            if (string.IsNullOrEmpty(cce.NumeroExportadorConfiable) == false)
                            {
                                xtw.WriteStartAttribute("NumeroExportadorConfiable"); xtw.WriteString(cce.NumeroExportadorConfiable.Trim()); xtw.WriteEndAttribute();
                            }
                            if (string.IsNullOrEmpty(cce.Incoterm) == false)
                            {
                                xtw.WriteStartAttribute("Incoterm"); xtw.WriteString(cce.Incoterm.Trim()); xtw.WriteEndAttribute();
                            }
                            if (cce.Subdivision != null)
                            {
                                xtw.WriteStartAttribute("Subdivision"); xtw.WriteString(cce.Subdivision.ToString()); xtw.WriteEndAttribute();
                            }
                            if (string.IsNullOrEmpty(cce.Observaciones) == false)
                            {
                                xtw.WriteStartAttribute("Observaciones"); xtw.WriteString(cce.Observaciones.Trim()); xtw.WriteEndAttribute();
                            }
                            // TipoCambioUSD uses plain ToString, so it keeps the stored value's
                            // digits. TotalUSD always has two decimals, so 1500 becomes "1500.00".
                            if (cce.TipoCambioUSD != 0)
                            {
                                xtw.WriteStartAttribute("TipoCambioUSD"); xtw.WriteString(cce.TipoCambioUSD.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                            }
                            if (cce.TotalUSD != 0)
                            {
                                // With two decimals fixed, 1234.567 is written "1234.57", and zero
                                // leaves the attribute out.
                                xtw.WriteStartAttribute("TotalUSD"); xtw.WriteString(cce.TotalUSD.ToString("N2").Replace(",", "").Trim()); xtw.WriteEndAttribute();
                            }
                            // cce:Emisor is skipped only when Curp is exactly "". A null Curp
                            // passes this test and writes an empty cce:Emisor element.
                            if ((cce.Emisor != null) && (cce.Emisor.Curp != ""))
                            {
                                xtw.WriteStartElement("cce:Emisor");
                                if (string.IsNullOrEmpty(cce.Emisor.Curp) == false)
                                {
                                    xtw.WriteStartAttribute("Curp"); xtw.WriteString(cce.Emisor.Curp.Trim()); xtw.WriteEndAttribute();
                                }
                                xtw.WriteEndElement();
                            }
                            // cce:Receptor is always written. Receptor and its NumRegIdTrib must
                            // be non-null.
                            xtw.WriteStartElement("cce:Receptor");
                            if (string.IsNullOrEmpty(cce.Receptor.Curp) == false)
                            {
                                xtw.WriteStartAttribute("Curp"); xtw.WriteString(cce.Receptor.Curp.Trim()); xtw.WriteEndAttribute();
                            }
                            // NumRegIdTrib is trimmed and written unconditionally. Curp before it
                            // is optional.
                            xtw.WriteStartAttribute("NumRegIdTrib"); xtw.WriteString(cce.Receptor.NumRegIdTrib.Trim()); xtw.WriteEndAttribute();
                            xtw.WriteEndElement();
                            // Destinatario is written when any of these fields differs from "".
                            // Domicilio must be non-null because its Calle is read in this test.
                            // The address element inside uses the same Calle test.
                            if (cce.Destinatario != null && (cce.Destinatario.NumRegIdTrib != "" || cce.Destinatario.Rfc != "" || cce.Destinatario.Curp != "" || cce.Destinatario.Nombre != "" || cce.Destinatario.Domicilio.Calle != ""))
                            {
                                xtw.WriteStartElement("cce:Destinatario");
                                if (string.IsNullOrEmpty(cce.Destinatario.NumRegIdTrib) == false)
                                {
                                    xtw.WriteStartAttribute("NumRegIdTrib"); xtw.WriteString(cce.Destinatario.NumRegIdTrib.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(cce.Destinatario.Rfc) == false)
                                {
                                    xtw.WriteStartAttribute("Rfc"); xtw.WriteString(cce.Destinatario.Rfc.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(cce.Destinatario.Curp) == false)
                                {
                                    xtw.WriteStartAttribute("Curp"); xtw.WriteString(cce.Destinatario.Curp.Trim()); xtw.WriteEndAttribute();
                                }
                                if (string.IsNullOrEmpty(cce.Destinatario.Nombre) == false)
                                {
                                    xtw.WriteStartAttribute("Nombre"); xtw.WriteString(cce.Destinatario.Nombre.Trim()); xtw.WriteEndAttribute();
                                }
                                // Only Calle being exactly "" leaves the address out. Calle is
                                // tested against "" rather than with IsNullOrEmpty, so a null
                                // Calle passes, reaches Trim and throws.
                                if (cce.Destinatario.Domicilio.Calle != "")
                                {
                                    xtw.WriteStartElement("cce:Domicilio");
                                    xtw.WriteStartAttribute("Calle"); xtw.WriteString(cce.Destinatario.Domicilio.Calle.Trim()); xtw.WriteEndAttribute();
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroExterior) == false)
                                    {
                                        xtw.WriteStartAttribute("NumeroExterior"); xtw.WriteString(cce.Destinatario.Domicilio.NumeroExterior.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroInterior) == false)
                                    {
                                        xtw.WriteStartAttribute("NumeroInterior"); xtw.WriteString(cce.Destinatario.Domicilio.NumeroInterior.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.Colonia) == false)
                                    {
                                        xtw.WriteStartAttribute("Colonia"); xtw.WriteString(cce.Destinatario.Domicilio.Colonia.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.Localidad) == false)
                                    {
                                        xtw.WriteStartAttribute("Localidad"); xtw.WriteString(cce.Destinatario.Domicilio.Localidad.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.Referencia) == false)
                                    {
                                        xtw.WriteStartAttribute("Referencia"); xtw.WriteString(cce.Destinatario.Domicilio.Referencia.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(cce.Destinatario.Domicilio.Municipio) == false)
                                    {
                                        xtw.WriteStartAttribute("Municipio"); xtw.WriteString(cce.Destinatario.Domicilio.Municipio.Trim()); xtw.WriteEndAttribute();
                                    }
                                    // Estado, Pais and CodigoPostal are required in the
                                    // destination address once Calle is set.
                                    xtw.WriteStartAttribute("Estado"); xtw.WriteString(cce.Destinatario.Domicilio.Estado.Trim()); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("Pais"); xtw.WriteString(cce.Destinatario.Domicilio.Pais.Trim()); xtw.WriteEndAttribute();
                                    xtw.WriteStartAttribute("CodigoPostal"); xtw.WriteString(cce.Destinatario.Domicilio.CodigoPostal.Trim()); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            if (cce.Mercancias != null && cce.Mercancias.Count > 0)
                            {
                                xtw.WriteStartElement("cce:Mercancias");
                                foreach (CLS_Mercancia mcs in cce.Mercancias)
                                {
                                    xtw.WriteStartElement("cce:Mercancia");
                                    // NoIdentificacion is required for each good.
                                    // FraccionArancelaria and UnidadAduana are optional.
                                    xtw.WriteStartAttribute("NoIdentificacion"); xtw.WriteString(mcs.NoIdentificacion.Trim()); xtw.WriteEndAttribute();
                                    if (string.IsNullOrEmpty(mcs.FraccionArancelaria) == false)
                                    {
                                        xtw.WriteStartAttribute("FraccionArancelaria"); xtw.WriteString(mcs.FraccionArancelaria.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (mcs.CantidadAduana != 0)
                                    {
                                        // CantidadAduana and ValorUnitarioAduana use plain
                                        // ToString, so they keep the stored digits. Zero leaves
                                        // each of them out.
                                        xtw.WriteStartAttribute("CantidadAduana"); xtw.WriteString(mcs.CantidadAduana.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    if (string.IsNullOrEmpty(mcs.UnidadAduana) == false)
                                    {
                                        xtw.WriteStartAttribute("UnidadAduana"); xtw.WriteString(mcs.UnidadAduana.Trim()); xtw.WriteEndAttribute();
                                    }
                                    if (mcs.ValorUnitarioAduana != 0)
                                    {
                                        xtw.WriteStartAttribute("ValorUnitarioAduana"); xtw.WriteString(mcs.ValorUnitarioAduana.ToString().Replace(",", "")); xtw.WriteEndAttribute();
                                    }
                                    // ValorDolares always has two decimals.
                                    // DescripcionesEspecificas must be non-null, and each entry
                                    // becomes its own cce:DescripcionesEspecificas element in
                                    // which Marca is required.
                                    xtw.WriteStartAttribute("ValorDolares"); xtw.WriteString(mcs.ValorDolares.ToString("N2").Replace(",", "")); xtw.WriteEndAttribute();
                                    foreach (CLS_DescripcionEspecifica des in mcs.DescripcionesEspecificas)
                                    {
                                        xtw.WriteStartElement("cce:DescripcionesEspecificas");
                                        xtw.WriteStartAttribute("Marca"); xtw.WriteString(des.Marca.Trim()); xtw.WriteEndAttribute();
                                        if (string.IsNullOrEmpty(des.Modelo) == false)
                                        {
                                            xtw.WriteStartAttribute("Modelo"); xtw.WriteString(des.Modelo.Trim()); xtw.WriteEndAttribute();
                                        }
                                        if (string.IsNullOrEmpty(des.SubModelo) == false)
                                        {
                                            xtw.WriteStartAttribute("SubModelo"); xtw.WriteString(des.SubModelo.Trim()); xtw.WriteEndAttribute();
                                        }
                                        if (string.IsNullOrEmpty(des.NumeroSerie) == false)
                                        {
                                            xtw.WriteStartAttribute("NumeroSerie"); xtw.WriteString(des.NumeroSerie.Trim()); xtw.WriteEndAttribute();
                                        }
                                        xtw.WriteEndElement();
                                    }

                                    // Closes cce:Mercancia after its DescripcionesEspecificas
                                    // children.
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            // Closes the entry's cce:ComercioExterior. Its children come in this
                            // order: Emisor, Receptor, Destinatario and Mercancias.
                            xtw.WriteEndElement();
                        }
                    }
                    if (comprobante.Complemento.INEConstruccion != null)
                    {
                        foreach (CLS_INEEntity inec in comprobante.Complemento.INEConstruccion)
                        {
                            xtw.WriteStartElement("ine:INE");
                            // Version and TipoProceso are required and trimmed. TipoComite is
                            // optional.
                            xtw.WriteStartAttribute("Version"); xtw.WriteString(inec.Version.Trim()); xtw.WriteEndAttribute();
                            xtw.WriteStartAttribute("TipoProceso"); xtw.WriteString(inec.TipoProceso.Trim()); xtw.WriteEndAttribute();
                            if (string.IsNullOrEmpty(inec.TipoComite) == false)
                            {
                                xtw.WriteStartAttribute("TipoComite"); xtw.WriteString(inec.TipoComite.Trim()); xtw.WriteEndAttribute();
                            }
                            // An IdContabilidad of 0 at the INE level means unset. Entidad and
                            // each entity's Contabilidad list must be non-null because they are
                            // iterated directly.
                            if (inec.IdContabilidad != 0)
                            {
                                xtw.WriteStartAttribute("IdContabilidad"); xtw.WriteString(inec.IdContabilidad.ToString()); xtw.WriteEndAttribute();
                            }
                            // Each Entidad writes one ine:Entidad with a required ClaveEntidad and
                            // an optional Ambito, followed by one ine:Contabilidad per accounting
                            // entry.
                            foreach (CLS_Entidad ent in inec.Entidad)
                            {
                                xtw.WriteStartElement("ine:Entidad");
                                xtw.WriteStartAttribute("ClaveEntidad"); xtw.WriteString(ent.ClaveEntidad.Trim()); xtw.WriteEndAttribute();
                                if (string.IsNullOrEmpty(ent.Ambito) == false)
                                {
                                    xtw.WriteStartAttribute("Ambito"); xtw.WriteString(ent.Ambito.Trim()); xtw.WriteEndAttribute();
                                }
                                foreach (CLS_Contabilidad con in ent.Contabilidad)
                                {
                                    xtw.WriteStartElement("ine:Contabilidad");
                                    // The accounting IdContabilidad is written through ToString
                                    // even when zero. This differs from the INE-level attribute,
                                    // where zero means unset.
                                    xtw.WriteStartAttribute("IdContabilidad"); xtw.WriteString(con.IdContabilidad.ToString()); xtw.WriteEndAttribute();
                                    xtw.WriteEndElement();
                                }
                                xtw.WriteEndElement();
                            }
                            // Closes the entry's ine:INE after all its Entidad children.
                            xtw.WriteEndElement();
                        }
                    }
                    // Payment values are strings in the model and are written as given after Trim.
                    // Their decimals and date formats therefore come from whoever filled the
                    // model. Only the tax amounts and rates below go through numeric formatting.
                    // Documentos and Impuestos of each payment must be non-null.
                    if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                    {
                        xtw.WriteStartElement("pago10:Pagos");
                        // In this complement, Version is optional and is left out when empty.
                        if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                        {
                            xtw.WriteStartAttribute("Version"); xtw.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim()); xtw.WriteEndAttribute();
                        }
                        foreach (CLS_Pago pa in comprobante.Complemento.RecepcionPagos.Pagos)
                        {
                            xtw.WriteStartElement("pago10:Pago");
                            // Every Pago attribute is optional in this code, FechaPago and Monto
                            // included. A payment whose fields are all null or empty writes a bare
                            // pago10:Pago.
                            if (!string.IsNullOrEmpty(pa.FechaPago)) { xtw.WriteStartAttribute("FechaPago"); xtw.WriteString(pa.FechaPago.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.FormaDePagoP)) { xtw.WriteStartAttribute("FormaDePagoP"); xtw.WriteString(pa.FormaDePagoP.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.MonedaP)) { xtw.WriteStartAttribute("MonedaP"); xtw.WriteString(pa.MonedaP.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.TipoCambioP)) { xtw.WriteStartAttribute("TipoCambioP"); xtw.WriteString(pa.TipoCambioP.Trim()); xtw.WriteEndAttribute(); }
                            // A Monto stored as "1500.5" is written exactly so. Nothing here pads
                            // it to the configured decimals.
                            if (!string.IsNullOrEmpty(pa.Monto)) { xtw.WriteStartAttribute("Monto"); xtw.WriteString(pa.Monto.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.NumOperacion)) { xtw.WriteStartAttribute("NumOperacion"); xtw.WriteString(pa.NumOperacion.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.RfcEmisorCtaOrd)) { xtw.WriteStartAttribute("RfcEmisorCtaOrd"); xtw.WriteString(pa.RfcEmisorCtaOrd.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.NomBancoOrdExt)) { xtw.WriteStartAttribute("NomBancoOrdExt"); xtw.WriteString(pa.NomBancoOrdExt.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.CtaOrdenante)) { xtw.WriteStartAttribute("CtaOrdenante"); xtw.WriteString(pa.CtaOrdenante.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.RfcEmisorCtaBen)) { xtw.WriteStartAttribute("RfcEmisorCtaBen"); xtw.WriteString(pa.RfcEmisorCtaBen.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.CtaBeneficiario)) { xtw.WriteStartAttribute("CtaBeneficiario"); xtw.WriteString(pa.CtaBeneficiario.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.TipoCadPago)) { xtw.WriteStartAttribute("TipoCadPago"); xtw.WriteString(pa.TipoCadPago.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.CertPago)) { xtw.WriteStartAttribute("CertPago"); xtw.WriteString(pa.CertPago.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.CadPago)) { xtw.WriteStartAttribute("CadPago"); xtw.WriteString(pa.CadPago.Trim()); xtw.WriteEndAttribute(); }
                            if (!string.IsNullOrEmpty(pa.SelloPago)) { xtw.WriteStartAttribute("SelloPago"); xtw.WriteString(pa.SelloPago.Trim()); xtw.WriteEndAttribute(); }
                            // All DoctoRelacionado elements of a payment are written before its
                            // Impuestos elements.
                            foreach (CLS_DoctoRelacionado dr in pa.Documentos)
                            {
                                // Each related document is optional field by field. IdDocumento,
                                // the serie and folio, and the three balance amounts are all
                                // skipped when empty.
                                xtw.WriteStartElement("pago10:DoctoRelacionado");
                                if (!string.IsNullOrEmpty(dr.IdDocumento)) { xtw.WriteStartAttribute("IdDocumento"); xtw.WriteString(dr.IdDocumento.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.Serie)) { xtw.WriteStartAttribute("Serie"); xtw.WriteString(dr.Serie.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.Folio)) { xtw.WriteStartAttribute("Folio"); xtw.WriteString(dr.Folio.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.MonedaDR)) { xtw.WriteStartAttribute("MonedaDR"); xtw.WriteString(dr.MonedaDR.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.TipoCambioDR)) { xtw.WriteStartAttribute("TipoCambioDR"); xtw.WriteString(dr.TipoCambioDR.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.MetodoDePagoDR)) { xtw.WriteStartAttribute("MetodoDePagoDR"); xtw.WriteString(dr.MetodoDePagoDR.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.NumParcialidad)) { xtw.WriteStartAttribute("NumParcialidad"); xtw.WriteString(dr.NumParcialidad.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.ImpSaldoAnt)) { xtw.WriteStartAttribute("ImpSaldoAnt"); xtw.WriteString(dr.ImpSaldoAnt.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.ImpPagado)) { xtw.WriteStartAttribute("ImpPagado"); xtw.WriteString(dr.ImpPagado.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(dr.ImpSaldoInsoluto)) { xtw.WriteStartAttribute("ImpSaldoInsoluto"); xtw.WriteString(dr.ImpSaldoInsoluto.Trim()); xtw.WriteEndAttribute(); }
                                xtw.WriteEndElement();
                            }
                            // Impuestos is a list here, so one payment can carry several
                            // pago10:Impuestos elements.
                            foreach (CLS_Impuestos imp in pa.Impuestos)
                            {
                                xtw.WriteStartElement("pago10:Impuestos");
                                // Both totals are strings and optional. An Impuestos entry with
                                // neither total and no lines writes an empty pago10:Impuestos.
                                if (!string.IsNullOrEmpty(imp.TotalImpuestosRetenidos)) { xtw.WriteStartAttribute("TotalImpuestosRetenidos"); xtw.WriteString(imp.TotalImpuestosRetenidos.Trim()); xtw.WriteEndAttribute(); }
                                if (!string.IsNullOrEmpty(imp.TotalImpuestosTrasladados)) { xtw.WriteStartAttribute("TotalImpuestosTrasladados"); xtw.WriteString(imp.TotalImpuestosTrasladados.Trim()); xtw.WriteEndAttribute(); }
                                if (imp.Retenciones != null && imp.Retenciones.Count > 0)
                                {
                                    xtw.WriteStartElement("pago10:Retenciones");
                                    foreach (CLS_Retencion ret in imp.Retenciones)
                                    {
                                        xtw.WriteStartElement("pago10:Retencion");
                                        if (!string.IsNullOrEmpty(ret.Impuesto)) { xtw.WriteStartAttribute("Impuesto"); xtw.WriteString(ret.Impuesto.Trim()); xtw.WriteEndAttribute(); }
                                        // Amounts not above zero are left out, so a 0 retention
                                        // amount never appears.
                                        if (ret.Importe > 0) { xtw.WriteStartAttribute("Importe"); xtw.WriteString(ret.Importe.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute(); }
                                        xtw.WriteEndElement();
                                    }
                                    xtw.WriteEndElement();
                                }

                                if (imp.Traslados != null && imp.Traslados.Count > 0)
                                {
                                    xtw.WriteStartElement("pago10:Traslados");
                                    foreach (CLS_Traslado tra in imp.Traslados)
                                    {
                                        xtw.WriteStartElement("pago10:Traslado");
                                        if (!string.IsNullOrEmpty(tra.Impuesto)) { xtw.WriteStartAttribute("Impuesto"); xtw.WriteString(tra.Impuesto.Trim()); xtw.WriteEndAttribute(); }
                                        if (!string.IsNullOrEmpty(tra.TipoFactor)) { xtw.WriteStartAttribute("TipoFactor"); xtw.WriteString(tra.TipoFactor.Trim()); xtw.WriteEndAttribute(); }
                                        // TasaOCuota always has six decimals, so 0.16 is written
                                        // "0.160000".
                                        if (tra.TasaOCuota > 0) { xtw.WriteStartAttribute("TasaOCuota"); xtw.WriteString(tra.TasaOCuota.ToString("N6").Replace(",", "").Trim()); xtw.WriteEndAttribute(); }
                                        // The transfer amount follows the same rule as the
                                        // retention amount: with two decimals, 160 becomes
                                        // "160.00", and zero leaves it out.
                                        if (tra.Importe > 0) { xtw.WriteStartAttribute("Importe"); xtw.WriteString(tra.Importe.ToString(CantidadDecimalesFormated).Replace(",", "").Trim()); xtw.WriteEndAttribute(); }
                                        xtw.WriteEndElement();
                                    }
                                    xtw.WriteEndElement();
                                }

                                xtw.WriteEndElement();
                            }

                            // Closes pago10:Pago after all its DoctoRelacionado and Impuestos
                            // children.
                            xtw.WriteEndElement();
                        }

                        // Closes pago10:Pagos once every payment has been written.
                        xtw.WriteEndElement();
                    }
                    if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                    {
                        xtw.WriteStartElement("leyendasFisc:LeyendasFiscales");
                        // Version of the legends complement is required and must be non-null.
                        xtw.WriteStartAttribute("version"); xtw.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim()); xtw.WriteEndAttribute();

                        foreach (CLS_Leyenda ley in comprobante.Complemento.LeyendasFiscales.Leyendas)
                        {
                            // Each legend writes one leyendasFisc:Leyenda element. The order of
                            // the legends follows the list.
                            xtw.WriteStartElement("leyendasFisc:Leyenda");

                            // disposicionFiscal and norma may be null or blank. textoLeyenda must
                            // be non-null because it is trimmed before the test.
                            if (ley.disposicionFiscal != null && !string.IsNullOrEmpty(ley.disposicionFiscal.Trim()))
                            {
                                xtw.WriteStartAttribute("disposicionFiscal"); xtw.WriteString(ley.disposicionFiscal.Trim()); xtw.WriteEndAttribute();
                            }

                            if (ley.norma != null && !string.IsNullOrEmpty(ley.norma.Trim()))
                            {
                                xtw.WriteStartAttribute("norma"); xtw.WriteString(ley.norma.Trim()); xtw.WriteEndAttribute();
                            }

                            // A textoLeyenda made only of spaces trims to empty and is skipped.
                            // The Leyenda element can then carry only disposicionFiscal and norma,
                            // or no attributes at all.
                            if (!string.IsNullOrEmpty(ley.textoLeyenda.Trim()))
                            {
                                xtw.WriteStartAttribute("textoLeyenda"); xtw.WriteString(ley.textoLeyenda.Trim()); xtw.WriteEndAttribute();
                            }

                            xtw.WriteEndElement();
                        }

                        // Closes leyendasFisc:LeyendasFiscales after all its legend elements.
                        xtw.WriteEndElement();
                    }



                    // Closes cfdi:Complemento. This call sits inside the presence test, so a
                    // Complemento object with nothing listed writes neither the start nor the end.
                    xtw.WriteEndElement();
                }
            }

            // Closes cfdi:Comprobante, the last open element. With no complement section written,
            // the root ends right after cfdi:Impuestos.
            xtw.WriteEndElement();
            // Close flushes the writer's buffer into the MemoryStream and closes the stream.
            // ToArray still works on a closed MemoryStream. The order must stay Close, then
            // ToArray; otherwise output still held in the buffer would be missing from the bytes.
            xtw.Close();
            // ToArray copies only the bytes actually written, not the stream's spare capacity, so
            // the array's length equals the document's size.
            bts = ms.ToArray();

        }
        catch (Exception ex)
        {
            // Rethrowing with throw ex passes on the same exception object, but its stack trace
            // now starts at this line.
            throw ex;
        }
        // Reached only when the try block completed. The catch always rethrows, so a failed build
        // never returns a partial array.
        return bts;
    }
}
}
