/*
 * Serialises a RetencionesEntity two ways: as UTF-8 XML bytes in a 1.0 or a 2.0 layout, and as a
 * pipe-delimited chain string. GeneraFacturaEx and GeneraFacturaEx20 run one document through the
 * steps in the order they require: check the key's expiry date, stamp version, certificate and
 * folio data onto the entity, clean its text fields, build the chain, sign it into Sello, and only
 * then write the XML, which embeds that Sello. The two chain builders share the _fields list with
 * AddToList, and each build starts a fresh list. The entity is changed in place along the way, so
 * callers see the stamped and cleaned values afterwards. Remote SOAP cancellation wrappers that
 * take UUIDs and key material complete the class.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using CFDLib.Entities.Retenciones;
using CFDLib.Entities.Retenciones.Complemento;
using Cryptography.Components;
using CFDLib.Entities;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using static CFDLib.Entities.Retenciones.RetencionesEntity;
using CFDLib.CFDIInvoiceOne;
using System.Xml.Schema;
using System.ServiceModel.Security;

namespace CFDLib.Bussines
{
    /// <summary>
    /// Holds no state apart from _fields, so callers create an instance and call the generate,
    /// chain, cleaning and cancellation methods on it. The XML writers and the chain builders read
    /// the same entity shape independently. A field added to one of them needs matching handling in
    /// the other, or the signed chain and the XML will carry different values.
    /// </summary>
    public class RetencionHandler
    {

        /// <summary>
        /// Working list for the chain builders. GeneraCadena and GeneraCadena20 assign a new list
        /// at the start of each build, AddToList and a few direct Add calls append to it, and the
        /// final string.Join reads it. Between builds it still holds the fields of the last chain,
        /// but nothing else in the class reads it.
        /// </summary>
        private List<string> _fields;

        /// <summary>
        /// Serialises an entity in the 1.0 layout into UTF-8 XML bytes. It makes two passes over
        /// Complementos. The first runs while the root start tag is still open: it decides which
        /// complement types are present and writes their xmlns attributes and schema pairs. The
        /// second writes the complement elements inside retenciones:Complemento. CantidadDecimales
        /// fixes the number of digits after the point in every amount. Exceptions are rethrown, so
        /// a failure returns no bytes.
        /// </summary>
        public byte[] generateXML(RetencionesEntity retencion, Int16 CantidadDecimales)
        {
            XmlTextWriter myXml;
            // Set as soon as Complementos has at least one entry, even when no entry passes its
            // type's check. A non-empty list therefore always produces a retenciones:Complemento
            // element, which may have no children.
            bool complementoIne = false;
            // One flag per complement type. The first pass sets a flag at most once, the first
            // time an entry of that type passes its content check. This keeps each xmlns attribute
            // and schema pair unique even when the list holds several entries of the same Tipo,
            // and the second pass uses the flag to decide whether to write that type.
            bool complementoINTDividendos = false;
            bool complementoINTEgresos = false;
            bool complementoArrendamiento = false;
            bool complementoEnajenacion = false;
            bool complementoIntereses = false;
            bool complementoHipotecarios = false;
            bool complementoDerivados = false;
            bool complementoPagosExtranjeros = false;
            bool complementoPlanesRetiro = false;
            bool complementoPremios = false;
            bool complementoSectorFinanciero = false;
            // Starts as a single space so that appended pairs are separated from the base pair,
            // which is written in front of this string later. Each appended pair also ends in a
            // space. If nothing is appended, the lone space is replaced by an empty string before
            // use.
            string schemaLocation = " ";
            // Standard numeric format N with the requested digits. With CantidadDecimales 2, the
            // value 1234.567 becomes 1,234.57 under a culture whose group separator is a comma.
            // The Replace(",", "") after each ToString strips that separator and leaves 1234.57.
            // With 0 the format is N0 and the text has no decimal point.
            string format = string.Format("N{0}", CantidadDecimales);
            byte[] Data = null;
            try
            {
                // The stream is read back through ToArray only after the writer is closed, and
                // closing flushes any buffered output. MemoryStream still allows ToArray once it
                // is closed.
                MemoryStream memoryStream = new MemoryStream();
                myXml = new XmlTextWriter(memoryStream, Encoding.UTF8);
                myXml.WriteStartDocument();
                // Indentation changes only the whitespace between elements. The chain that is
                // signed is built from entity values, not from this text, so the formatting has no
                // effect on Sello.
                myXml.Formatting = Formatting.Indented;

                // The prefix is part of the element name string, and the writer is not given its
                // namespace URI. The xmlns:retenciones attribute written next is what binds the
                // prefix in the output.
                myXml.WriteStartElement("retenciones:Retenciones");

                myXml.WriteStartAttribute("xmlns:retenciones");
                myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1");
                myXml.WriteEndAttribute();

                myXml.WriteStartAttribute("xmlns:xsi");
                myXml.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                myXml.WriteEndAttribute();

                // First pass. Namespace declarations are attributes of the root, and the writer
                // accepts attributes only while the root start tag is open. This loop therefore
                // has to run before any child element is written; moving it below the Emisor block
                // would make the writer throw.
                if (retencion.Complementos != null && retencion.Complementos.Count > 0)
                {
                    complementoIne = true;
                    foreach (IComplementoEntity complemento in retencion.Complementos)
                    {
                        // Each case casts with as, so an entry whose Tipo does not match its
                        // concrete class becomes null, and the member access throws
                        // NullReferenceException. Tipo and the entry's class must agree.
                        switch (complemento.Tipo)
                        {
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                // The ARRENDAMIENTO_EN_FIDEICOMISO namespace is declared only when
                                // PagProvEfecPorFiduc is not exactly -0.01. An entry with that
                                // value neither sets the flag nor adds its schema pair.
                                if (!complementoArrendamiento && (complemento as ArrendamientoenfideicomisoEntity).PagProvEfecPorFiduc != -0.01M)
                                {
                                    complementoArrendamiento = true;
                                    myXml.WriteStartAttribute("xmlns:arrendamientoenfideicomiso");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso/arrendamientoenfideicomiso.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.DIVIDENDOS:
                                if (!complementoINTDividendos)
                                {
                                    DividendosEntity dividendos = complemento as DividendosEntity;
                                    // DIVIDENDOS is declared if either test passes: DividOUtil has
                                    // a non-empty CveTipDivOUtil, or Remanente has a ProporcionRem
                                    // other than -0.01. The second pass applies the same two tests
                                    // per entry to decide which child elements to write.
                                    if ((dividendos.DividOUtil != null && !string.IsNullOrEmpty(dividendos.DividOUtil.CveTipDivOUtil)) ||
                                    (dividendos.Remanente != null && dividendos.Remanente.ProporcionRem != -0.01M))
                                    {
                                        complementoINTDividendos = true;
                                        myXml.WriteStartAttribute("xmlns:dividendos");
                                        myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos");
                                        schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos/dividendos.xsd ";
                                        myXml.WriteEndAttribute();
                                    }
                                }
                                break;
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                // The string-keyed cases, this one and INTERESES through
                                // SECTOR_FINANCIERO, declare their namespace when one named text
                                // field is non-empty. IsNullOrEmpty is used, so a value made only
                                // of spaces counts as present.
                                if (!complementoEnajenacion && !string.IsNullOrEmpty((complemento as EnajenacionDeAccionesEntity).ContratoIntermediacion))
                                {
                                    complementoEnajenacion = true;
                                    myXml.WriteStartAttribute("xmlns:enajenaciondeacciones");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones/enajenaciondeacciones.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                // The only test here is that DeduccOSalidas exists. An entry that
                                // has only IngresosOEntradas or only RetEfectFideicomiso does not
                                // declare the namespace, so nothing is written for it later.
                                if (!complementoINTEgresos && (complemento as FideicomisonoempresarialEntity).DeduccOSalidas != null)
                                {
                                    complementoINTEgresos = true;
                                    myXml.WriteStartAttribute("xmlns:fideicomisonoempresarial");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial/fideicomisonoempresarial.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                if (!complementoIntereses && !string.IsNullOrEmpty((complemento as InteresesEntity).SistFinanciero))
                                {
                                    complementoIntereses = true;
                                    myXml.WriteStartAttribute("xmlns:intereses");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereses");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereses http://www.sat.gob.mx/esquemas/retencionpago/1/intereses/intereses.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                if (!complementoHipotecarios && !string.IsNullOrEmpty((complemento as IntereseshipotecariosEntity).CreditoDeInstFinanc))
                                {
                                    complementoHipotecarios = true;
                                    myXml.WriteStartAttribute("xmlns:intereseshipotecarios");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios/intereseshipotecarios.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                // As with PagProvEfecPorFiduc above, the key field is an amount,
                                // and only the exact value -0.01 keeps the namespace from being
                                // declared. Zero and negative amounts still declare it.
                                if (!complementoDerivados && (complemento as OperacionesconderivadosEntity).MontGanAcum != -0.01M)
                                {
                                    complementoDerivados = true;
                                    myXml.WriteStartAttribute("xmlns:operacionesconderivados");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados/operacionesconderivados.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                if (!complementoPagosExtranjeros && !string.IsNullOrEmpty((complemento as PagosaextranjerosEntity).EsBenefEfectDelCobro))
                                {
                                    complementoPagosExtranjeros = true;
                                    myXml.WriteStartAttribute("xmlns:pagosaextranjeros");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros/pagosaextranjeros.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                if (!complementoPlanesRetiro && !string.IsNullOrEmpty((complemento as PlanesderetiroEntity).SistemaFinanc))
                                {
                                    complementoPlanesRetiro = true;
                                    myXml.WriteStartAttribute("xmlns:planesderetiro");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro/planesderetiro.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                if (!complementoPremios && !string.IsNullOrEmpty((complemento as PremiosEntity).EntidadFederativa))
                                {
                                    complementoPremios = true;
                                    myXml.WriteStartAttribute("xmlns:premios");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/premios");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/premios http://www.sat.gob.mx/esquemas/retencionpago/1/premios/premios.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                // The last case that can append to schemaLocation. Because it uses
                                // the same pattern, the order of the pairs in the final attribute
                                // follows the order in which the qualifying entries first appear
                                // in the list, not the order of these cases.
                                if (!complementoSectorFinanciero && !string.IsNullOrEmpty((complemento as SectorFinancieroEntity).IdFideicom))
                                {
                                    complementoSectorFinanciero = true;
                                    myXml.WriteStartAttribute("xmlns:sectorfinanciero");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero");
                                    // This is the last pair that can be appended, and it has a
                                    // trailing space, like the pairs above.
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero/sectorfinanciero.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            // Tipo values without a case are ignored in both passes, but they
                            // still count toward complementoIne through the list count above.
                            default:
                                break;
                        }
                    }
                }

                // Example: if only DIVIDENDOS was declared, schemaLocation holds a space, the
                // dividendos namespace, a space, its xsd path and a trailing space. The attribute
                // then reads the base namespace, the base xsd, the dividendos namespace and the
                // dividendos xsd, with single spaces between them and one space at the end.
                myXml.WriteStartAttribute("xsi:schemaLocation");
                // IsNullOrWhiteSpace is true only for the untouched single space, because every
                // appended pair contains text. The ternary then empties the string so that the
                // base pair is not followed by a stray blank.
                schemaLocation = string.IsNullOrWhiteSpace(schemaLocation) ? "" : schemaLocation;
                myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1 http://www.sat.gob.mx/esquemas/retencionpago/1/retencionpagov1.xsd" + schemaLocation);
                myXml.WriteEndAttribute();

                // Root attributes follow. Each optional attribute is written only when its source
                // string is non-empty, and each value written is trimmed. retencion.Retenciones
                // itself must be non-null, since it is dereferenced here without a check.
                if (!string.IsNullOrEmpty(retencion.Retenciones.Version))
                {
                    myXml.WriteStartAttribute("Version");
                    myXml.WriteString(retencion.Retenciones.Version.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.CveRetenc))
                {
                    myXml.WriteStartAttribute("CveRetenc");
                    myXml.WriteString(retencion.Retenciones.CveRetenc.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.FolioInt))
                {
                    myXml.WriteStartAttribute("FolioInt");
                    myXml.WriteString(retencion.Retenciones.FolioInt.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.FechaFormatted))
                {
                    myXml.WriteStartAttribute("FechaExp");
                    // The trimmed FechaFormatted text gets a fixed -06:00 suffix. GeneraCadena
                    // appends the same suffix to the same property, so the signed chain and this
                    // attribute carry identical date text.
                    myXml.WriteString(retencion.Retenciones.FechaFormatted.Trim() + "-06:00");
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.DescRetenc))
                {
                    myXml.WriteStartAttribute("DescRetenc");
                    myXml.WriteString(retencion.Retenciones.DescRetenc.Trim());
                    myXml.WriteEndAttribute();
                }

                // Cert, NumCert and Sello are filled by GeneraFacturaEx before this method runs.
                // If the method is called directly on an entity without them, the root simply
                // lacks these attributes.
                if (!string.IsNullOrEmpty(retencion.Retenciones.Cert))
                {
                    myXml.WriteStartAttribute("Cert");
                    myXml.WriteString(retencion.Retenciones.Cert.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.NumCert))
                {
                    myXml.WriteStartAttribute("NumCert");
                    myXml.WriteString(retencion.Retenciones.NumCert.Trim());
                    myXml.WriteEndAttribute();
                }

                // Sello is written last among the root attributes. It is the value computed from
                // the chain, so the chain must not include it, and GeneraCadena indeed never reads
                // Sello.
                if (!string.IsNullOrEmpty(retencion.Retenciones.Sello))
                {
                    myXml.WriteStartAttribute("Sello");
                    myXml.WriteString(retencion.Retenciones.Sello.Trim());
                    myXml.WriteEndAttribute();
                }

                // The Emisor element exists only when RFCEmisor has text. NomDenRazSocE and CURPE
                // on their own do not produce it, although GeneraCadena reads Emisor regardless.
                if (retencion.Emisor != null && !string.IsNullOrEmpty(retencion.Emisor.RFCEmisor))
                {
                    myXml.WriteStartElement("retenciones:Emisor");

                    myXml.WriteStartAttribute("RFCEmisor");
                    myXml.WriteString(retencion.Emisor.RFCEmisor.Trim());
                    myXml.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(retencion.Emisor.NomDenRazSocE))
                    {
                        myXml.WriteStartAttribute("NomDenRazSocE");
                        myXml.WriteString(retencion.Emisor.NomDenRazSocE.Trim());
                        myXml.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(retencion.Emisor.CURPE))
                    {
                        myXml.WriteStartAttribute("CURPE");
                        myXml.WriteString(retencion.Emisor.CURPE.Trim());
                        myXml.WriteEndAttribute();
                    }

                    myXml.WriteEndElement();
                }

                // Receptor is written only when Nacionalidad has text. The value goes out as
                // entered, but the branch below compares it trimmed and upper-cased. 'Nacional' or
                // ' nacional ' therefore take the national path, and any other text, for example
                // 'Extranjero' or a misspelling, takes the foreign path.
                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    myXml.WriteStartElement("retenciones:Receptor");

                    myXml.WriteStartAttribute("Nacionalidad");
                    myXml.WriteString(retencion.Receptor.Nacionalidad.Trim());
                    myXml.WriteEndAttribute();

                    if (string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()))
                    {
                        // If the national path is chosen but Nacional is null, Receptor is written
                        // with only its Nacionalidad attribute and no child element.
                        if (retencion.Receptor.Nacional != null)
                        {
                            myXml.WriteStartElement("retenciones:Nacional");

                            myXml.WriteStartAttribute("RFCRecep");
                            // RFCRecep is trimmed without a null check, so a Nacional object must
                            // carry an RFCRecep. Only NomDenRazSocR and CURPR are optional here.
                            myXml.WriteString(retencion.Receptor.Nacional.RFCRecep.Trim());
                            myXml.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.NomDenRazSocR))
                            {
                                myXml.WriteStartAttribute("NomDenRazSocR");
                                myXml.WriteString(retencion.Receptor.Nacional.NomDenRazSocR.Trim());
                                myXml.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.CURPR))
                            {
                                myXml.WriteStartAttribute("CURPR");
                                myXml.WriteString(retencion.Receptor.Nacional.CURPR.Trim());
                                myXml.WriteEndAttribute();
                            }                            

                            myXml.WriteEndElement();
                        }
                    }
                    else
                    {
                        // On the foreign path NumRegIdTrib is optional. NomDenRazSocR is trimmed
                        // unconditionally, so it must be non-null whenever Extranjero is set.
                        if (retencion.Receptor.Extranjero != null)
                        {
                            myXml.WriteStartElement("retenciones:Extranjero");
                            if (!string.IsNullOrEmpty(retencion.Receptor.Extranjero.NumRegIdTrib))
                            {
                                myXml.WriteStartAttribute("NumRegIdTrib");
                                myXml.WriteString(retencion.Receptor.Extranjero.NumRegIdTrib.Trim());
                                myXml.WriteEndAttribute();
                            }
                            myXml.WriteStartAttribute("NomDenRazSocR");
                            myXml.WriteString(retencion.Receptor.Extranjero.NomDenRazSocR.Trim());
                            myXml.WriteEndAttribute();
                            myXml.WriteEndElement();
                        }
                    }

                    myXml.WriteEndElement();
                }

                // MesIni, MesFin and Ejerc are written through ToString with no emptiness check,
                // so all three attributes are present whenever Periodo exists.
                if (retencion.Periodo != null)
                {
                    myXml.WriteStartElement("retenciones:Periodo");

                    myXml.WriteStartAttribute("MesIni");
                    myXml.WriteString(retencion.Periodo.MesIni.ToString().Trim());
                    myXml.WriteEndAttribute();
                    myXml.WriteStartAttribute("MesFin");
                    myXml.WriteString(retencion.Periodo.MesFin.ToString().Trim());
                    myXml.WriteEndAttribute();
                    myXml.WriteStartAttribute("Ejerc");
                    myXml.WriteString(retencion.Periodo.Ejerc.ToString().Trim());
                    myXml.WriteEndAttribute();

                    myXml.WriteEndElement();
                }

                // All four totals are always written, with no -0.01 check, formatted with the
                // shared format and stripped of group separators. In this layout the attribute
                // names start with a lower-case letter, unlike in the 2.0 writer.
                if (retencion.Totales != null)
                {
                    myXml.WriteStartElement("retenciones:Totales");
                    
                    myXml.WriteStartAttribute("montoTotOperacion");
                    // Example with N2: MontoTotOperacion 10500.5 is formatted as 10,500.50, and
                    // the Replace turns it into 10500.50. The same two steps are applied to every
                    // amount in both writers.
                    myXml.WriteString(retencion.Totales.MontoTotOperacion.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("montoTotGrav");
                    myXml.WriteString(retencion.Totales.MontoTotGrav.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("montoTotExent");
                    myXml.WriteString(retencion.Totales.MontoTotExent.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("montoTotRet");
                    myXml.WriteString(retencion.Totales.MontTotRet.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    // A missing or empty ImpuestosRetenidos list just closes Totales with its four
                    // attributes and no children.
                    if(retencion.Totales.ImpuestosRetenidos != null && retencion.Totales.ImpuestosRetenidos.Count > 0)
                    {
                        // One ImpRetenidos element per list entry, in list order. TipoPagoRet is
                        // trimmed unconditionally and must be non-null. montoRet is always
                        // written, even when it equals -0.01.
                        foreach(ImpRetenidos item in retencion.Totales.ImpuestosRetenidos)
                        {
                            myXml.WriteStartElement("retenciones:ImpRetenidos");

                            myXml.WriteStartAttribute("TipoPagoRet");
                            myXml.WriteString(item.TipoPagoRet.Trim());
                            myXml.WriteEndAttribute();

                            myXml.WriteStartAttribute("montoRet");
                            myXml.WriteString(item.MontoRet.ToString(format).Replace(",", "").Trim());
                            myXml.WriteEndAttribute();

                            // A BaseRet of exactly -0.01 leaves the attribute out. Any other
                            // value, zero and negatives included, is written. For example, BaseRet
                            // 0 with N2 gives 0.00.
                            if (item.BaseRet != -0.01M)
                            {
                                myXml.WriteStartAttribute("BaseRet");
                                myXml.WriteString(item.BaseRet.ToString(format).Replace(",", "").Trim());
                                myXml.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.Impuesto))
                            {
                                myXml.WriteStartAttribute("Impuesto");
                                myXml.WriteString(item.Impuesto.Trim());
                                myXml.WriteEndAttribute();
                            }

                            myXml.WriteEndElement();
                        }
                    }

                    myXml.WriteEndElement();
                }

                // Second pass over the same list. It runs after the root attributes and all other
                // children, so the complement block is always the last child of the root.
                if (complementoIne)
                {
                    myXml.WriteStartElement("retenciones:Complemento");

                    foreach (IComplementoEntity ct in retencion.Complementos)
                    {
                        switch (ct.Tipo)
                        {
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                ArrendamientoenfideicomisoEntity aenefid = ct as ArrendamientoenfideicomisoEntity;
                                // The test is the per-type flag, not this entry's own check. If
                                // the list holds two ARRENDAMIENTO_EN_FIDEICOMISO entries and only
                                // one passed the first-pass test, both are written here.
                                if (complementoArrendamiento)
                                {
                                    myXml.WriteStartElement("arrendamientoenfideicomiso:Arrendamientoenfideicomiso");

                                    myXml.WriteStartAttribute("Version");
                                    // Version is trimmed without a null check, so every entry
                                    // written here must have its Version set. The same holds for
                                    // the other complement types except PAGOS_A_EXTRANJEROS and
                                    // PLANES_DE_RETIRO, which write Version untrimmed.
                                    myXml.WriteString(aenefid.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("PagProvEfecPorFiduc");
                                    // PagProvEfecPorFiduc, RendimFideicom and DeduccCorresp are
                                    // always written. The three amounts after them are optional
                                    // under the -0.01 test, and the description is optional under
                                    // the empty-string test.
                                    myXml.WriteString(aenefid.PagProvEfecPorFiduc.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("RendimFideicom");
                                    myXml.WriteString(aenefid.RendimFideicom.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("DeduccCorresp");
                                    myXml.WriteString(aenefid.DeduccCorresp.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    if (aenefid.MontTotRet != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRet");
                                        myXml.WriteString(aenefid.MontTotRet.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (aenefid.MontResFiscDistFibras != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontResFiscDistFibras");
                                        myXml.WriteString(aenefid.MontResFiscDistFibras.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (aenefid.MontOtrosConceptDistr != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontOtrosConceptDistr");
                                        myXml.WriteString(aenefid.MontOtrosConceptDistr.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(aenefid.DescrMontOtrosConceptDistr))
                                    {
                                        myXml.WriteStartAttribute("DescrMontOtrosConceptDistr");
                                        myXml.WriteString(aenefid.DescrMontOtrosConceptDistr.Trim());
                                        myXml.WriteEndAttribute();
                                    }
                                    
                                    myXml.WriteEndElement();
                                }
                                break;

                            case TipoComplementos.DIVIDENDOS:
                                DividendosEntity div = ct as DividendosEntity;
                                if (complementoINTDividendos)
                                {
                                    myXml.WriteStartElement("dividendos:Dividendos");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(div.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    // Dividendos is written whenever its flag is set, but its
                                    // children repeat the first-pass tests for each entry. An
                                    // entry that passes neither test therefore yields an empty
                                    // dividendos:Dividendos element carrying only Version.
                                    if (div.DividOUtil != null && !string.IsNullOrEmpty(div.DividOUtil.CveTipDivOUtil))
                                    {
                                        myXml.WriteStartElement("dividendos:DividOUtil");

                                        myXml.WriteStartAttribute("CveTipDivOUtil");
                                        myXml.WriteString(div.DividOUtil.CveTipDivOUtil.Trim());
                                        myXml.WriteEndAttribute();

                                        if (div.DividOUtil.MontISRAcredRetMexico != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredRetMexico");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredRetMexico.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontISRAcredRetExtranjero != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredRetExtranjero");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredRetExtranjero.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontRetExtDivExt != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontRetExtDivExt");
                                            myXml.WriteString(div.DividOUtil.MontRetExtDivExt.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        // TipoSocDistrDiv sits between the optional amounts and is
                                        // written unconditionally and trimmed. It must be non-null
                                        // whenever DividOUtil passes the CveTipDivOUtil test.
                                        myXml.WriteStartAttribute("TipoSocDistrDiv");
                                        myXml.WriteString(div.DividOUtil.TipoSocDistrDiv.Trim());
                                        myXml.WriteEndAttribute();

                                        if (div.DividOUtil.MontISRAcredNal != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredNal");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredNal.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontDivAcumNal != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontDivAcumNal");
                                            myXml.WriteString(div.DividOUtil.MontDivAcumNal.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontDivAcumExt != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontDivAcumExt");
                                            myXml.WriteString(div.DividOUtil.MontDivAcumExt.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    // Remanente is written only when ProporcionRem is not -0.01.
                                    // It then gets that single attribute, formatted like any other
                                    // amount.
                                    if (div.Remanente != null && div.Remanente.ProporcionRem != -0.01M)
                                    {
                                        myXml.WriteStartElement("dividendos:Remanente");

                                        myXml.WriteStartAttribute("ProporcionRem");
                                        myXml.WriteString(div.Remanente.ProporcionRem.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                                                              
                                        myXml.WriteEndElement();
                                    }
                                    
                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                EnajenacionDeAccionesEntity ena = ct as EnajenacionDeAccionesEntity;
                                if (complementoEnajenacion)
                                {
                                    // All four attributes are unconditional. Ganancia and Perdida
                                    // get no -0.01 test here, so whatever they hold is formatted
                                    // and written.
                                    myXml.WriteStartElement("enajenaciondeacciones:EnajenaciondeAcciones");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(ena.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("ContratoIntermediacion");
                                    myXml.WriteString(ena.ContratoIntermediacion.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("Ganancia");
                                    myXml.WriteString(ena.Ganancia.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("Perdida");
                                    myXml.WriteString(ena.Perdida.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                FideicomisonoempresarialEntity fne = ct as FideicomisonoempresarialEntity;
                                // This flag was set only by the presence of DeduccOSalidas, yet
                                // IngresosOEntradas and RetEfectFideicomiso below are still
                                // written for any entry that has them.
                                if (complementoINTEgresos)
                                {
                                    myXml.WriteStartElement("fideicomisonoempresarial:Fideicomisonoempresarial");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(fne.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    // Each of the three parts is written only if its object
                                    // exists. Inside a part, every amount is unconditional, and
                                    // the Concepto values are trimmed without a null check.
                                    if(fne.IngresosOEntradas != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:IngresosOEntradas");

                                        myXml.WriteStartAttribute("MontTotEntradasPeriodo");
                                        myXml.WriteString(fne.IngresosOEntradas.MontTotEntradasPeriodo.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PartPropAcumDelFideicom");
                                        myXml.WriteString(fne.IngresosOEntradas.PartPropAcumDelFideicom.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PropDelMontTot");
                                        myXml.WriteString(fne.IngresosOEntradas.PropDelMontTot.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        if(fne.IngresosOEntradas.IntegracIngresos != null)
                                        {
                                            myXml.WriteStartElement("fideicomisonoempresarial:IntegracIngresos");

                                            myXml.WriteStartAttribute("Concepto");
                                            myXml.WriteString(fne.IngresosOEntradas.IntegracIngresos.Concepto.Trim());
                                            myXml.WriteEndAttribute();

                                            myXml.WriteEndElement();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    // DeduccOSalidas mirrors IngresosOEntradas: three
                                    // unconditional amounts, then an optional child built from the
                                    // Concepto of IntegracEgresos.
                                    if(fne.DeduccOSalidas != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:DeduccOSalidas");

                                        myXml.WriteStartAttribute("MontTotEgresPeriodo");
                                        myXml.WriteString(fne.DeduccOSalidas.MontTotEgresPeriodo.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PartPropDelFideicom");
                                        myXml.WriteString(fne.DeduccOSalidas.PartPropDelFideicom.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PropDelMontTot");
                                        myXml.WriteString(fne.DeduccOSalidas.PropDelMontTot.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        if (fne.DeduccOSalidas.IntegracEgresos != null)
                                        {
                                            myXml.WriteStartElement("fideicomisonoempresarial:IntegracEgresos");

                                            myXml.WriteStartAttribute("ConceptoS");
                                            myXml.WriteString(fne.DeduccOSalidas.IntegracEgresos.Concepto.Trim());
                                            myXml.WriteEndAttribute();

                                            myXml.WriteEndElement();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    // DescRetRelPagFideic is trimmed unconditionally, so it must
                                    // be non-null when RetEfectFideicomiso is set.
                                    // MontRetRelPagFideic has no -0.01 test here.
                                    if(fne.RetEfectFideicomiso != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:RetEfectFideicomiso");

                                        myXml.WriteStartAttribute("MontRetRelPagFideic");
                                        myXml.WriteString(fne.RetEfectFideicomiso.MontRetRelPagFideic.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescRetRelPagFideic");
                                        myXml.WriteString(fne.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                InteresesEntity ineres = ct as InteresesEntity;
                                if (complementoIntereses)
                                {
                                    // Every attribute of intereses:Intereses is unconditional.
                                    // SistFinanciero passed the first-pass test, but
                                    // RetiroAORESRetInt and OperFinancDerivad are trimmed without
                                    // checks and must be non-null.
                                    myXml.WriteStartElement("intereses:Intereses");
                                    
                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(ineres.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("SistFinanciero");
                                    myXml.WriteString(ineres.SistFinanciero.Trim());
                                    myXml.WriteEndAttribute();
                                    
                                    myXml.WriteStartAttribute("RetiroAORESRetInt");
                                    myXml.WriteString(ineres.RetiroAORESRetInt.Trim());
                                    myXml.WriteEndAttribute();
                                    
                                    myXml.WriteStartAttribute("OperFinancDerivad");
                                    myXml.WriteString(ineres.OperFinancDerivad.Trim());
                                    myXml.WriteEndAttribute();
                                    
                                    myXml.WriteStartAttribute("MontIntNominal");
                                    myXml.WriteString(ineres.MontIntNominal.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontIntReal");
                                    myXml.WriteString(ineres.MontIntReal.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();
                                    
                                    myXml.WriteStartAttribute("Perdida");
                                    myXml.WriteString(ineres.Perdida.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                IntereseshipotecariosEntity inthip = ct as IntereseshipotecariosEntity;
                                if (complementoHipotecarios)
                                {
                                    // CreditoDeInstFinanc and SaldoInsoluto are always written.
                                    // The four amounts after them use the -0.01 test, and
                                    // NumContrato uses the empty-string test.
                                    myXml.WriteStartElement("intereseshipotecarios:Intereseshipotecarios");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(inthip.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("CreditoDeInstFinanc");
                                    myXml.WriteString(inthip.CreditoDeInstFinanc.Trim());
                                    myXml.WriteEndAttribute();
                                    
                                    myXml.WriteStartAttribute("SaldoInsoluto");
                                    myXml.WriteString(inthip.SaldoInsoluto.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    if (inthip.PropDeducDelCredit != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("PropDeducDelCredit");
                                        myXml.WriteString(inthip.PropDeducDelCredit.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntNominalesDev != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntNominalesDev");
                                        myXml.WriteString(inthip.MontTotIntNominalesDev.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntNominalesDevYPag != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntNominalesDevYPag");
                                        myXml.WriteString(inthip.MontTotIntNominalesDevYPag.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntRealPagDeduc != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntRealPagDeduc");
                                        myXml.WriteString(inthip.MontTotIntRealPagDeduc.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(inthip.NumContrato))
                                    {
                                        myXml.WriteStartAttribute("NumContrato");
                                        myXml.WriteString(inthip.NumContrato.Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                OperacionesconderivadosEntity opcder = ct as OperacionesconderivadosEntity;
                                if (complementoDerivados)
                                {
                                    // MontGanAcum passed the first-pass test, so it is not -0.01
                                    // for the entry that set the flag, though it may be for a
                                    // later entry of the same type. MontPerdDed is written with no
                                    // test.
                                    myXml.WriteStartElement("operacionesconderivados:Operacionesconderivados");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(opcder.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontGanAcum");
                                    myXml.WriteString(opcder.MontGanAcum.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontPerdDed");
                                    myXml.WriteString(opcder.MontPerdDed.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                PagosaextranjerosEntity pagosaex = ct as PagosaextranjerosEntity;
                                if (complementoPagosExtranjeros)
                                {
                                    myXml.WriteStartElement("pagosaextranjeros:Pagosaextranjeros");

                                    myXml.WriteStartAttribute("Version");
                                    // Version is written without Trim here and in the
                                    // PLANES_DE_RETIRO case, so surrounding spaces in these two
                                    // Version values reach the XML unchanged, while AddToList
                                    // trims them in the chain.
                                    myXml.WriteString(pagosaex.Version);
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("EsBenefEfectDelCobro");
                                    myXml.WriteString(pagosaex.EsBenefEfectDelCobro.Trim());
                                    myXml.WriteEndAttribute();

                                    // NoBeneficiario and Beneficiario are independent: either,
                                    // both or neither may be written, each only when its object is
                                    // set. All of their values are trimmed without null checks
                                    // except NomDenRazSocB, which is written untrimmed.
                                    if(pagosaex.NoBeneficiario != null)
                                    {
                                        myXml.WriteStartElement("pagosaextranjeros:NoBeneficiario");

                                        myXml.WriteStartAttribute("PaisDeResidParaEfecFisc");
                                        myXml.WriteString(pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("ConceptoPago");
                                        myXml.WriteString(pagosaex.NoBeneficiario.ConceptoPago.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescripcionConcepto");
                                        myXml.WriteString(pagosaex.NoBeneficiario.DescripcionConcepto.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    if (pagosaex.Beneficiario != null)
                                    {
                                        myXml.WriteStartElement("pagosaextranjeros:Beneficiario");

                                        myXml.WriteStartAttribute("RFC");
                                        myXml.WriteString(pagosaex.Beneficiario.RFC.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("CURP");
                                        myXml.WriteString(pagosaex.Beneficiario.CURP.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("NomDenRazSocB");
                                        myXml.WriteString(pagosaex.Beneficiario.NomDenRazSocB);
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("ConceptoPago");
                                        myXml.WriteString(pagosaex.Beneficiario.ConceptoPago.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescripcionConcepto");
                                        myXml.WriteString(pagosaex.Beneficiario.DescripcionConcepto.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                PlanesderetiroEntity planesd = ct as PlanesderetiroEntity;
                                if (complementoPlanesRetiro)
                                {
                                    myXml.WriteStartElement("planesderetiro:Planesderetiro");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(planesd.Version);
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("SistemaFinanc");
                                    myXml.WriteString(planesd.SistemaFinanc.Trim());
                                    myXml.WriteEndAttribute();

                                    // Attribute order follows statement order. Optional amounts,
                                    // skipped at -0.01, alternate with
                                    // MontIntRealesDevengAniooInmAnt and the two HuboRetiros
                                    // values, which are always written; the HuboRetiros strings
                                    // must be non-null.
                                    if (planesd.MontTotAportAnioInmAnterior != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotAportAnioInmAnterior");
                                        myXml.WriteString(planesd.MontTotAportAnioInmAnterior.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("MontIntRealesDevengAniooInmAnt");
                                    myXml.WriteString(planesd.MontIntRealesDevengAniooInmAnt.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("HuboRetirosAnioInmAntPer");
                                    myXml.WriteString(planesd.HuboRetirosAnioInmAntPer.Trim());
                                    myXml.WriteEndAttribute();

                                    if (planesd.MontTotRetiradoAnioInmAntPer != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRetiradoAnioInmAntPer");
                                        myXml.WriteString(planesd.MontTotRetiradoAnioInmAntPer.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (planesd.MontTotExentRetiradoAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotExentRetiradoAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotExentRetiradoAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (planesd.MontTotExedenteAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotExedenteAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotExedenteAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("HuboRetirosAnioInmAnt");
                                    myXml.WriteString(planesd.HuboRetirosAnioInmAnt.Trim());
                                    myXml.WriteEndAttribute();

                                    if (planesd.MontTotRetiradoAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRetiradoAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotRetiradoAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                PremiosEntity prem = ct as PremiosEntity;
                                if (complementoPremios)
                                {
                                    // premios:Premios writes all five attributes with no checks.
                                    // EntidadFederativa is known to be non-empty only for the
                                    // entry that set the flag.
                                    myXml.WriteStartElement("premios:Premios");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(prem.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("EntidadFederativa");
                                    myXml.WriteString(prem.EntidadFederativa.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPago");
                                    myXml.WriteString(prem.MontTotPago.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPagoGrav");
                                    myXml.WriteString(prem.MontTotPagoGrav.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPagoExent");
                                    myXml.WriteString(prem.MontTotPagoExent.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();


                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                SectorFinancieroEntity secfi = ct as SectorFinancieroEntity;
                                if (complementoSectorFinanciero)
                                {
                                    // NomFideicom is the only optional attribute. IdFideicom and
                                    // DescripFideicom are trimmed unconditionally and must be
                                    // non-null.
                                    myXml.WriteStartElement("sectorfinanciero:SectorFinanciero");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(secfi.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("IdFideicom");
                                    myXml.WriteString(secfi.IdFideicom.Trim());
                                    myXml.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(secfi.NomFideicom))
                                    {
                                        myXml.WriteStartAttribute("NomFideicom");
                                        myXml.WriteString(secfi.NomFideicom.Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("DescripFideicom");
                                    myXml.WriteString(secfi.DescripFideicom.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                        }
                    }
                    // Closes retenciones:Complemento, then the root element, then the writer.
                    // Close flushes the writer and closes the MemoryStream, and ToArray still
                    // returns the whole buffer afterwards.
                    myXml.WriteEndElement();
                }
                myXml.WriteEndElement();
                myXml.Close();

                Data = memoryStream.ToArray();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return Data;
        }

        /// <summary>
        /// Same two-pass serialisation as generateXML, for the 2.0 layout. The root namespace and
        /// base schema pair move to version 2, and several attribute names change, such as
        /// Certificado, NoCertificado, RfcE, NacionalidadR, RfcR, CurpR and Ejercicio.
        /// LugarExpRetenc, RegimenFiscalE, DomicilioFiscalR, UtilidadBimestral and
        /// ISRCorrespondiente are added, and CURPE is no longer written. Period months and payment
        /// type come from the SAT-suffixed properties. The complement output is the same as in the
        /// 1.0 writer.
        /// </summary>
        public byte[] generateXML20(RetencionesEntity retencion, Int16 CantidadDecimales)
        {
            XmlTextWriter myXml;
            bool complementoIne = false;
            bool complementoINTDividendos = false;
            bool complementoINTEgresos = false;
            bool complementoArrendamiento = false;
            bool complementoEnajenacion = false;
            bool complementoIntereses = false;
            bool complementoHipotecarios = false;
            bool complementoDerivados = false;
            bool complementoPagosExtranjeros = false;
            bool complementoPlanesRetiro = false;
            bool complementoPremios = false;
            bool complementoSectorFinanciero = false;
            string schemaLocation = " ";
            string format = string.Format("N{0}", CantidadDecimales);
            byte[] Data = null;
            try
            {
                MemoryStream memoryStream = new MemoryStream();
                myXml = new XmlTextWriter(memoryStream, Encoding.UTF8);
                myXml.WriteStartDocument();
                myXml.Formatting = Formatting.Indented;

                myXml.WriteStartElement("retenciones:Retenciones");

                myXml.WriteStartAttribute("xmlns:retenciones");
                // Only the root namespace and its schema pair move to version 2. Every complement
                // namespace and schema pair declared below still uses the version 1 paths, exactly
                // as in generateXML.
                myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/2");
                myXml.WriteEndAttribute();

                myXml.WriteStartAttribute("xmlns:xsi");
                myXml.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                myXml.WriteEndAttribute();

                // First pass, identical to generateXML. The flags and schemaLocation are filled
                // while the root start tag is still open, which is the only time the writer
                // accepts these xmlns attributes.
                if (retencion.Complementos != null && retencion.Complementos.Count > 0)
                {
                    complementoIne = true;
                    foreach (IComplementoEntity complemento in retencion.Complementos)
                    {
                        switch (complemento.Tipo)
                        {
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                if (!complementoArrendamiento && (complemento as ArrendamientoenfideicomisoEntity).PagProvEfecPorFiduc != -0.01M)
                                {
                                    complementoArrendamiento = true;
                                    myXml.WriteStartAttribute("xmlns:arrendamientoenfideicomiso");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso/arrendamientoenfideicomiso.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.DIVIDENDOS:
                                if (!complementoINTDividendos)
                                {
                                    DividendosEntity dividendos = complemento as DividendosEntity;
                                    if ((dividendos.DividOUtil != null && !string.IsNullOrEmpty(dividendos.DividOUtil.CveTipDivOUtil)) ||
                                    (dividendos.Remanente != null && dividendos.Remanente.ProporcionRem != -0.01M))
                                    {
                                        complementoINTDividendos = true;
                                        myXml.WriteStartAttribute("xmlns:dividendos");
                                        myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos");
                                        schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos/dividendos.xsd ";
                                        myXml.WriteEndAttribute();
                                    }
                                }
                                break;
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                if (!complementoEnajenacion && !string.IsNullOrEmpty((complemento as EnajenacionDeAccionesEntity).ContratoIntermediacion))
                                {
                                    complementoEnajenacion = true;
                                    myXml.WriteStartAttribute("xmlns:enajenaciondeacciones");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones http://www.sat.gob.mx/esquemas/retencionpago/1/enajenaciondeacciones/enajenaciondeacciones.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                if (!complementoINTEgresos && (complemento as FideicomisonoempresarialEntity).DeduccOSalidas != null)
                                {
                                    complementoINTEgresos = true;
                                    myXml.WriteStartAttribute("xmlns:fideicomisonoempresarial");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial http://www.sat.gob.mx/esquemas/retencionpago/1/fideicomisonoempresarial/fideicomisonoempresarial.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                if (!complementoIntereses && !string.IsNullOrEmpty((complemento as InteresesEntity).SistFinanciero))
                                {
                                    complementoIntereses = true;
                                    myXml.WriteStartAttribute("xmlns:intereses");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereses");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereses http://www.sat.gob.mx/esquemas/retencionpago/1/intereses/intereses.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                if (!complementoHipotecarios && !string.IsNullOrEmpty((complemento as IntereseshipotecariosEntity).CreditoDeInstFinanc))
                                {
                                    complementoHipotecarios = true;
                                    myXml.WriteStartAttribute("xmlns:intereseshipotecarios");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios/intereseshipotecarios.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                if (!complementoDerivados && (complemento as OperacionesconderivadosEntity).MontGanAcum != -0.01M)
                                {
                                    complementoDerivados = true;
                                    myXml.WriteStartAttribute("xmlns:operacionesconderivados");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados/operacionesconderivados.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                if (!complementoPagosExtranjeros && !string.IsNullOrEmpty((complemento as PagosaextranjerosEntity).EsBenefEfectDelCobro))
                                {
                                    complementoPagosExtranjeros = true;
                                    myXml.WriteStartAttribute("xmlns:pagosaextranjeros");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros/pagosaextranjeros.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                if (!complementoPlanesRetiro && !string.IsNullOrEmpty((complemento as PlanesderetiroEntity).SistemaFinanc))
                                {
                                    complementoPlanesRetiro = true;
                                    myXml.WriteStartAttribute("xmlns:planesderetiro");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro/planesderetiro.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                if (!complementoPremios && !string.IsNullOrEmpty((complemento as PremiosEntity).EntidadFederativa))
                                {
                                    complementoPremios = true;
                                    myXml.WriteStartAttribute("xmlns:premios");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/premios");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/premios http://www.sat.gob.mx/esquemas/retencionpago/1/premios/premios.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                if (!complementoSectorFinanciero && !string.IsNullOrEmpty((complemento as SectorFinancieroEntity).IdFideicom))
                                {
                                    complementoSectorFinanciero = true;
                                    myXml.WriteStartAttribute("xmlns:sectorfinanciero");
                                    myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero");
                                    schemaLocation += "http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero http://www.sat.gob.mx/esquemas/retencionpago/1/sectorfinanciero/sectorfinanciero.xsd ";
                                    myXml.WriteEndAttribute();
                                }
                                break;
                            default:
                                break;
                        }
                    }
                }

                myXml.WriteStartAttribute("xsi:schemaLocation");
                schemaLocation = string.IsNullOrWhiteSpace(schemaLocation) ? "" : schemaLocation;
                // Base pair for the version 2 schema, followed by the collected complement pairs.
                // With no complement declared, the attribute holds just this pair, without a
                // trailing space.
                myXml.WriteString("http://www.sat.gob.mx/esquemas/retencionpago/2 http://www.sat.gob.mx/esquemas/retencionpago/2/retencionpagov2.xsd" + schemaLocation);
                myXml.WriteEndAttribute();

                if (!string.IsNullOrEmpty(retencion.Retenciones.Version))
                {
                    myXml.WriteStartAttribute("Version");
                    myXml.WriteString(retencion.Retenciones.Version.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.CveRetenc))
                {
                    myXml.WriteStartAttribute("CveRetenc");
                    myXml.WriteString(retencion.Retenciones.CveRetenc.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.FolioInt))
                {
                    myXml.WriteStartAttribute("FolioInt");
                    myXml.WriteString(retencion.Retenciones.FolioInt.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.FechaFormatted))
                {
                    myXml.WriteStartAttribute("FechaExp");
                    // Unlike the 1.0 writer, FechaFormatted is written as it is, with no offset
                    // suffix and no trimming. GeneraCadena20 adds no suffix either, though
                    // AddToList trims the value there.
                    myXml.WriteString(retencion.Retenciones.FechaFormatted);
                    myXml.WriteEndAttribute();
                }

                // Optional LugarExpRetenc, written between FechaExp and DescRetenc when non-empty.
                // GeneraCadena20 places it at the same relative position in the chain.
                if (!string.IsNullOrEmpty(retencion.Retenciones.LugarExpRetenc))
                {
                    myXml.WriteStartAttribute("LugarExpRetenc");
                    myXml.WriteString(retencion.Retenciones.LugarExpRetenc.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.DescRetenc))
                {
                    myXml.WriteStartAttribute("DescRetenc");
                    myXml.WriteString(retencion.Retenciones.DescRetenc.Trim());
                    myXml.WriteEndAttribute();
                }

               

                if (!string.IsNullOrEmpty(retencion.Retenciones.Cert))
                {
                    // The same Cert and NumCert values as in the 1.0 writer, under the attribute
                    // names Certificado and NoCertificado.
                    myXml.WriteStartAttribute("Certificado");
                    myXml.WriteString(retencion.Retenciones.Cert.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.NumCert))
                {
                    myXml.WriteStartAttribute("NoCertificado");
                    myXml.WriteString(retencion.Retenciones.NumCert.Trim());
                    myXml.WriteEndAttribute();
                }

                if (!string.IsNullOrEmpty(retencion.Retenciones.Sello))
                {
                    myXml.WriteStartAttribute("Sello");
                    myXml.WriteString(retencion.Retenciones.Sello.Trim());
                    myXml.WriteEndAttribute();
                }

                if (retencion.Emisor != null && !string.IsNullOrEmpty(retencion.Emisor.RFCEmisor))
                {
                    myXml.WriteStartElement("retenciones:Emisor");

                    // RFCEmisor is written as RfcE. The Emisor element is still gated on RFCEmisor
                    // being non-empty.
                    myXml.WriteStartAttribute("RfcE");
                    myXml.WriteString(retencion.Emisor.RFCEmisor.Trim());
                    myXml.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(retencion.Emisor.NomDenRazSocE))
                    {
                        myXml.WriteStartAttribute("NomDenRazSocE");
                        myXml.WriteString(retencion.Emisor.NomDenRazSocE.Trim());
                        myXml.WriteEndAttribute();
                    }

                    // RegimenFiscalE takes the place of CURPE. This writer never emits CURPE, even
                    // when it is set.
                    if (!string.IsNullOrEmpty(retencion.Emisor.RegimenFiscalE))
                    {
                        myXml.WriteStartAttribute("RegimenFiscalE");
                        myXml.WriteString(retencion.Emisor.RegimenFiscalE.Trim());
                        myXml.WriteEndAttribute();
                    }


                    myXml.WriteEndElement();
                }

                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    myXml.WriteStartElement("retenciones:Receptor");

                    // The same Nacionalidad value and the same national-or-foreign choice as in
                    // the 1.0 writer, written under the name NacionalidadR.
                    myXml.WriteStartAttribute("NacionalidadR");
                    myXml.WriteString(retencion.Receptor.Nacionalidad.Trim());
                    myXml.WriteEndAttribute();

                    if (string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()))
                    {
                        if (retencion.Receptor.Nacional != null)
                        {
                            myXml.WriteStartElement("retenciones:Nacional");

                            // As in the 1.0 writer, RFCRecep is trimmed without a check and must
                            // be present; only the attribute name changes to RfcR.
                            myXml.WriteStartAttribute("RfcR");
                            myXml.WriteString(retencion.Receptor.Nacional.RFCRecep.Trim());
                            myXml.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.NomDenRazSocR))
                            {
                                myXml.WriteStartAttribute("NomDenRazSocR");
                                myXml.WriteString(retencion.Receptor.Nacional.NomDenRazSocR.Trim());
                                myXml.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.CURPR))
                            {
                                myXml.WriteStartAttribute("CurpR");
                                myXml.WriteString(retencion.Receptor.Nacional.CURPR.Trim());
                                myXml.WriteEndAttribute();
                            }

                            // DomicilioFiscalR is optional and is written last on
                            // retenciones:Nacional, after CurpR.
                            if (!string.IsNullOrEmpty(retencion.Receptor.Nacional.DomicilioFiscalR))
                            {
                                myXml.WriteStartAttribute("DomicilioFiscalR");
                                myXml.WriteString(retencion.Receptor.Nacional.DomicilioFiscalR.Trim());
                                myXml.WriteEndAttribute();
                            }

                            myXml.WriteEndElement();
                        }
                    }
                    else
                    {
                        if (retencion.Receptor.Extranjero != null)
                        {
                            myXml.WriteStartElement("retenciones:Extranjero");
                            if (!string.IsNullOrEmpty(retencion.Receptor.Extranjero.NumRegIdTrib))
                            {
                                // Only the attribute name changes here. NomDenRazSocR below is
                                // still written unconditionally and must be non-null.
                                myXml.WriteStartAttribute("NumRegIdTribR");
                                myXml.WriteString(retencion.Receptor.Extranjero.NumRegIdTrib.Trim());
                                myXml.WriteEndAttribute();
                            }
                            myXml.WriteStartAttribute("NomDenRazSocR");
                            myXml.WriteString(retencion.Receptor.Extranjero.NomDenRazSocR.Trim());
                            myXml.WriteEndAttribute();
                            myXml.WriteEndElement();
                        }
                    }

                    myXml.WriteEndElement();
                }

                if (retencion.Periodo != null)
                {
                    myXml.WriteStartElement("retenciones:Periodo");

                    myXml.WriteStartAttribute("MesIni");
                    // The months come from MesIniSAT and MesFinSAT instead of MesIni and MesFin.
                    // GeneraCadena20 reads the same properties, so the chain and the XML agree.
                    myXml.WriteString(retencion.Periodo.MesIniSAT.ToString().Trim());
                    myXml.WriteEndAttribute();
                    myXml.WriteStartAttribute("MesFin");
                    myXml.WriteString(retencion.Periodo.MesFinSAT.ToString().Trim());
                    myXml.WriteEndAttribute();
                    myXml.WriteStartAttribute("Ejercicio");
                    myXml.WriteString(retencion.Periodo.Ejerc.ToString().Trim());
                    myXml.WriteEndAttribute();

                    myXml.WriteEndElement();
                }

                if (retencion.Totales != null)
                {
                    myXml.WriteStartElement("retenciones:Totales");

                    // Totals use capitalised attribute names in this layout. The values are
                    // formatted exactly as in generateXML and are always written.
                    myXml.WriteStartAttribute("MontoTotOperacion");
                    myXml.WriteString(retencion.Totales.MontoTotOperacion.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("MontoTotGrav");
                    myXml.WriteString(retencion.Totales.MontoTotGrav.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("MontoTotExent");
                    myXml.WriteString(retencion.Totales.MontoTotExent.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    myXml.WriteStartAttribute("MontoTotRet");
                    myXml.WriteString(retencion.Totales.MontTotRet.ToString(format).Replace(",", ""));
                    myXml.WriteEndAttribute();

                    // UtilidadBimestral and ISRCorrespondiente use a positive test instead of the
                    // -0.01 one. Zero and any negative value leave the attribute out, so 0.00 is
                    // never written for them.
                    if (retencion.Totales.UtilidadBimestral > 0m)
                    {
                        myXml.WriteStartAttribute("UtilidadBimestral");
                        myXml.WriteString(retencion.Totales.UtilidadBimestral.ToString(format).Replace(",", ""));
                        myXml.WriteEndAttribute();
                    }

                    if (retencion.Totales.ISRCorrespondiente > 0m)
                    {
                        myXml.WriteStartAttribute("ISRCorrespondiente");
                        myXml.WriteString(retencion.Totales.ISRCorrespondiente.ToString(format).Replace(",", ""));
                        myXml.WriteEndAttribute();
                    }

                    if (retencion.Totales.ImpuestosRetenidos != null && retencion.Totales.ImpuestosRetenidos.Count > 0)
                    {
                        foreach (ImpRetenidos item in retencion.Totales.ImpuestosRetenidos)
                        {
                            myXml.WriteStartElement("retenciones:ImpRetenidos");

                            myXml.WriteStartAttribute("TipoPagoRet");
                            // TipoPagoRetSAT replaces TipoPagoRet as the source. It is trimmed
                            // without a check, so it must be non-null for every entry.
                            myXml.WriteString(item.TipoPagoRetSAT.Trim());
                            myXml.WriteEndAttribute();

                            myXml.WriteStartAttribute("MontoRet");
                            myXml.WriteString(item.MontoRet.ToString(format).Replace(",", "").Trim());
                            myXml.WriteEndAttribute();

                            if (item.BaseRet != -0.01M)
                            {
                                myXml.WriteStartAttribute("BaseRet");
                                myXml.WriteString(item.BaseRet.ToString(format).Replace(",", "").Trim());
                                myXml.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(item.Impuesto))
                            {
                                // The tax code is written as ImpuestoRet in this layout, and the
                                // amount as MontoRet with a capital M.
                                myXml.WriteStartAttribute("ImpuestoRet");
                                myXml.WriteString(item.Impuesto.Trim());
                                myXml.WriteEndAttribute();
                            }

                            myXml.WriteEndElement();
                        }
                    }

                    myXml.WriteEndElement();
                }

                // From here to the end the complement output matches generateXML line for line,
                // including the per-type flags and the version 1 prefixes declared in the first
                // pass.
                if (complementoIne)
                {
                    myXml.WriteStartElement("retenciones:Complemento");

                    foreach (IComplementoEntity ct in retencion.Complementos)
                    {
                        switch (ct.Tipo)
                        {
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                ArrendamientoenfideicomisoEntity aenefid = ct as ArrendamientoenfideicomisoEntity;
                                if (complementoArrendamiento)
                                {
                                    myXml.WriteStartElement("arrendamientoenfideicomiso:Arrendamientoenfideicomiso");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(aenefid.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("PagProvEfecPorFiduc");
                                    myXml.WriteString(aenefid.PagProvEfecPorFiduc.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("RendimFideicom");
                                    myXml.WriteString(aenefid.RendimFideicom.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("DeduccCorresp");
                                    myXml.WriteString(aenefid.DeduccCorresp.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    if (aenefid.MontTotRet != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRet");
                                        myXml.WriteString(aenefid.MontTotRet.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (aenefid.MontResFiscDistFibras != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontResFiscDistFibras");
                                        myXml.WriteString(aenefid.MontResFiscDistFibras.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (aenefid.MontOtrosConceptDistr != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontOtrosConceptDistr");
                                        myXml.WriteString(aenefid.MontOtrosConceptDistr.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(aenefid.DescrMontOtrosConceptDistr))
                                    {
                                        myXml.WriteStartAttribute("DescrMontOtrosConceptDistr");
                                        myXml.WriteString(aenefid.DescrMontOtrosConceptDistr.Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;

                            case TipoComplementos.DIVIDENDOS:
                                DividendosEntity div = ct as DividendosEntity;
                                // As in the 1.0 writer, the flag decides whether
                                // dividendos:Dividendos is written for every DIVIDENDOS entry,
                                // while each child repeats its own per-entry test.
                                if (complementoINTDividendos)
                                {
                                    myXml.WriteStartElement("dividendos:Dividendos");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(div.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    if (div.DividOUtil != null && !string.IsNullOrEmpty(div.DividOUtil.CveTipDivOUtil))
                                    {
                                        myXml.WriteStartElement("dividendos:DividOUtil");

                                        myXml.WriteStartAttribute("CveTipDivOUtil");
                                        myXml.WriteString(div.DividOUtil.CveTipDivOUtil.Trim());
                                        myXml.WriteEndAttribute();

                                        if (div.DividOUtil.MontISRAcredRetMexico != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredRetMexico");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredRetMexico.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontISRAcredRetExtranjero != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredRetExtranjero");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredRetExtranjero.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontRetExtDivExt != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontRetExtDivExt");
                                            myXml.WriteString(div.DividOUtil.MontRetExtDivExt.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        myXml.WriteStartAttribute("TipoSocDistrDiv");
                                        myXml.WriteString(div.DividOUtil.TipoSocDistrDiv.Trim());
                                        myXml.WriteEndAttribute();

                                        if (div.DividOUtil.MontISRAcredNal != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontISRAcredNal");
                                            myXml.WriteString(div.DividOUtil.MontISRAcredNal.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontDivAcumNal != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontDivAcumNal");
                                            myXml.WriteString(div.DividOUtil.MontDivAcumNal.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        if (div.DividOUtil.MontDivAcumExt != -0.01M)
                                        {
                                            myXml.WriteStartAttribute("MontDivAcumExt");
                                            myXml.WriteString(div.DividOUtil.MontDivAcumExt.ToString(format).Replace(",", "").Trim());
                                            myXml.WriteEndAttribute();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    if (div.Remanente != null && div.Remanente.ProporcionRem != -0.01M)
                                    {
                                        myXml.WriteStartElement("dividendos:Remanente");

                                        myXml.WriteStartAttribute("ProporcionRem");
                                        myXml.WriteString(div.Remanente.ProporcionRem.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                EnajenacionDeAccionesEntity ena = ct as EnajenacionDeAccionesEntity;
                                if (complementoEnajenacion)
                                {
                                    myXml.WriteStartElement("enajenaciondeacciones:EnajenaciondeAcciones");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(ena.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("ContratoIntermediacion");
                                    myXml.WriteString(ena.ContratoIntermediacion.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("Ganancia");
                                    myXml.WriteString(ena.Ganancia.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("Perdida");
                                    myXml.WriteString(ena.Perdida.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                FideicomisonoempresarialEntity fne = ct as FideicomisonoempresarialEntity;
                                // As in generateXML, only DeduccOSalidas set this flag, but every
                                // part that exists on the entry is written.
                                if (complementoINTEgresos)
                                {
                                    myXml.WriteStartElement("fideicomisonoempresarial:Fideicomisonoempresarial");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(fne.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    if (fne.IngresosOEntradas != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:IngresosOEntradas");

                                        myXml.WriteStartAttribute("MontTotEntradasPeriodo");
                                        myXml.WriteString(fne.IngresosOEntradas.MontTotEntradasPeriodo.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PartPropAcumDelFideicom");
                                        myXml.WriteString(fne.IngresosOEntradas.PartPropAcumDelFideicom.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PropDelMontTot");
                                        myXml.WriteString(fne.IngresosOEntradas.PropDelMontTot.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        if (fne.IngresosOEntradas.IntegracIngresos != null)
                                        {
                                            myXml.WriteStartElement("fideicomisonoempresarial:IntegracIngresos");

                                            myXml.WriteStartAttribute("Concepto");
                                            myXml.WriteString(fne.IngresosOEntradas.IntegracIngresos.Concepto.Trim());
                                            myXml.WriteEndAttribute();

                                            myXml.WriteEndElement();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    if (fne.DeduccOSalidas != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:DeduccOSalidas");

                                        myXml.WriteStartAttribute("MontTotEgresPeriodo");
                                        myXml.WriteString(fne.DeduccOSalidas.MontTotEgresPeriodo.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PartPropDelFideicom");
                                        myXml.WriteString(fne.DeduccOSalidas.PartPropDelFideicom.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("PropDelMontTot");
                                        myXml.WriteString(fne.DeduccOSalidas.PropDelMontTot.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        if (fne.DeduccOSalidas.IntegracEgresos != null)
                                        {
                                            myXml.WriteStartElement("fideicomisonoempresarial:IntegracEgresos");

                                            myXml.WriteStartAttribute("ConceptoS");
                                            myXml.WriteString(fne.DeduccOSalidas.IntegracEgresos.Concepto.Trim());
                                            myXml.WriteEndAttribute();

                                            myXml.WriteEndElement();
                                        }

                                        myXml.WriteEndElement();
                                    }

                                    if (fne.RetEfectFideicomiso != null)
                                    {
                                        myXml.WriteStartElement("fideicomisonoempresarial:RetEfectFideicomiso");

                                        myXml.WriteStartAttribute("MontRetRelPagFideic");
                                        myXml.WriteString(fne.RetEfectFideicomiso.MontRetRelPagFideic.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescRetRelPagFideic");
                                        myXml.WriteString(fne.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                InteresesEntity ineres = ct as InteresesEntity;
                                if (complementoIntereses)
                                {
                                    myXml.WriteStartElement("intereses:Intereses");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(ineres.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("SistFinanciero");
                                    myXml.WriteString(ineres.SistFinanciero.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("RetiroAORESRetInt");
                                    myXml.WriteString(ineres.RetiroAORESRetInt.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("OperFinancDerivad");
                                    myXml.WriteString(ineres.OperFinancDerivad.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontIntNominal");
                                    myXml.WriteString(ineres.MontIntNominal.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontIntReal");
                                    myXml.WriteString(ineres.MontIntReal.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("Perdida");
                                    myXml.WriteString(ineres.Perdida.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                IntereseshipotecariosEntity inthip = ct as IntereseshipotecariosEntity;
                                if (complementoHipotecarios)
                                {
                                    myXml.WriteStartElement("intereseshipotecarios:Intereseshipotecarios");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(inthip.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("CreditoDeInstFinanc");
                                    myXml.WriteString(inthip.CreditoDeInstFinanc.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("SaldoInsoluto");
                                    myXml.WriteString(inthip.SaldoInsoluto.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    if (inthip.PropDeducDelCredit != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("PropDeducDelCredit");
                                        myXml.WriteString(inthip.PropDeducDelCredit.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntNominalesDev != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntNominalesDev");
                                        myXml.WriteString(inthip.MontTotIntNominalesDev.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntNominalesDevYPag != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntNominalesDevYPag");
                                        myXml.WriteString(inthip.MontTotIntNominalesDevYPag.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (inthip.MontTotIntRealPagDeduc != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotIntRealPagDeduc");
                                        myXml.WriteString(inthip.MontTotIntRealPagDeduc.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(inthip.NumContrato))
                                    {
                                        myXml.WriteStartAttribute("NumContrato");
                                        myXml.WriteString(inthip.NumContrato.Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                OperacionesconderivadosEntity opcder = ct as OperacionesconderivadosEntity;
                                if (complementoDerivados)
                                {
                                    myXml.WriteStartElement("operacionesconderivados:Operacionesconderivados");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(opcder.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontGanAcum");
                                    myXml.WriteString(opcder.MontGanAcum.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontPerdDed");
                                    myXml.WriteString(opcder.MontPerdDed.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                PagosaextranjerosEntity pagosaex = ct as PagosaextranjerosEntity;
                                if (complementoPagosExtranjeros)
                                {
                                    myXml.WriteStartElement("pagosaextranjeros:Pagosaextranjeros");

                                    myXml.WriteStartAttribute("Version");
                                    // Version is again written untrimmed in PAGOS_A_EXTRANJEROS
                                    // and in PLANES_DE_RETIRO below.
                                    myXml.WriteString(pagosaex.Version);
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("EsBenefEfectDelCobro");
                                    myXml.WriteString(pagosaex.EsBenefEfectDelCobro.Trim());
                                    myXml.WriteEndAttribute();

                                    if (pagosaex.NoBeneficiario != null)
                                    {
                                        myXml.WriteStartElement("pagosaextranjeros:NoBeneficiario");

                                        myXml.WriteStartAttribute("PaisDeResidParaEfecFisc");
                                        myXml.WriteString(pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("ConceptoPago");
                                        myXml.WriteString(pagosaex.NoBeneficiario.ConceptoPago.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescripcionConcepto");
                                        myXml.WriteString(pagosaex.NoBeneficiario.DescripcionConcepto.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    if (pagosaex.Beneficiario != null)
                                    {
                                        myXml.WriteStartElement("pagosaextranjeros:Beneficiario");

                                        myXml.WriteStartAttribute("RFC");
                                        myXml.WriteString(pagosaex.Beneficiario.RFC.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("CURP");
                                        myXml.WriteString(pagosaex.Beneficiario.CURP.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("NomDenRazSocB");
                                        myXml.WriteString(pagosaex.Beneficiario.NomDenRazSocB);
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("ConceptoPago");
                                        myXml.WriteString(pagosaex.Beneficiario.ConceptoPago.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteStartAttribute("DescripcionConcepto");
                                        myXml.WriteString(pagosaex.Beneficiario.DescripcionConcepto.Trim());
                                        myXml.WriteEndAttribute();

                                        myXml.WriteEndElement();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                PlanesderetiroEntity planesd = ct as PlanesderetiroEntity;
                                if (complementoPlanesRetiro)
                                {
                                    myXml.WriteStartElement("planesderetiro:Planesderetiro");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(planesd.Version);
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("SistemaFinanc");
                                    myXml.WriteString(planesd.SistemaFinanc.Trim());
                                    myXml.WriteEndAttribute();

                                    if (planesd.MontTotAportAnioInmAnterior != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotAportAnioInmAnterior");
                                        myXml.WriteString(planesd.MontTotAportAnioInmAnterior.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("MontIntRealesDevengAniooInmAnt");
                                    myXml.WriteString(planesd.MontIntRealesDevengAniooInmAnt.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("HuboRetirosAnioInmAntPer");
                                    myXml.WriteString(planesd.HuboRetirosAnioInmAntPer.Trim());
                                    myXml.WriteEndAttribute();

                                    if (planesd.MontTotRetiradoAnioInmAntPer != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRetiradoAnioInmAntPer");
                                        myXml.WriteString(planesd.MontTotRetiradoAnioInmAntPer.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (planesd.MontTotExentRetiradoAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotExentRetiradoAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotExentRetiradoAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    if (planesd.MontTotExedenteAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotExedenteAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotExedenteAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("HuboRetirosAnioInmAnt");
                                    myXml.WriteString(planesd.HuboRetirosAnioInmAnt.Trim());
                                    myXml.WriteEndAttribute();

                                    if (planesd.MontTotRetiradoAnioInmAnt != -0.01M)
                                    {
                                        myXml.WriteStartAttribute("MontTotRetiradoAnioInmAnt");
                                        myXml.WriteString(planesd.MontTotRetiradoAnioInmAnt.ToString(format).Replace(",", "").Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                PremiosEntity prem = ct as PremiosEntity;
                                if (complementoPremios)
                                {
                                    myXml.WriteStartElement("premios:Premios");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(prem.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("EntidadFederativa");
                                    myXml.WriteString(prem.EntidadFederativa.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPago");
                                    myXml.WriteString(prem.MontTotPago.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPagoGrav");
                                    myXml.WriteString(prem.MontTotPagoGrav.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("MontTotPagoExent");
                                    myXml.WriteString(prem.MontTotPagoExent.ToString(format).Replace(",", "").Trim());
                                    myXml.WriteEndAttribute();


                                    myXml.WriteEndElement();
                                }
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                SectorFinancieroEntity secfi = ct as SectorFinancieroEntity;
                                if (complementoSectorFinanciero)
                                {
                                    myXml.WriteStartElement("sectorfinanciero:SectorFinanciero");

                                    myXml.WriteStartAttribute("Version");
                                    myXml.WriteString(secfi.Version.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteStartAttribute("IdFideicom");
                                    myXml.WriteString(secfi.IdFideicom.Trim());
                                    myXml.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(secfi.NomFideicom))
                                    {
                                        myXml.WriteStartAttribute("NomFideicom");
                                        myXml.WriteString(secfi.NomFideicom.Trim());
                                        myXml.WriteEndAttribute();
                                    }

                                    myXml.WriteStartAttribute("DescripFideicom");
                                    myXml.WriteString(secfi.DescripFideicom.Trim());
                                    myXml.WriteEndAttribute();

                                    myXml.WriteEndElement();
                                }
                                break;
                        }
                    }
                    // Closes the complement block, then the root. Close flushes and closes the
                    // stream, and the byte array is taken afterwards.
                    myXml.WriteEndElement();
                }
                myXml.WriteEndElement();
                myXml.Close();

                Data = memoryStream.ToArray();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return Data;
        }

        /// <summary>
        /// Creates the file, or truncates an existing one, and writes all of Data in one call. A
        /// null Data throws at Data.Length after the file has already been created empty.
        /// </summary>
        public void WriteFile(string FileName, byte[] Data)
        {
            FileStream fs = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            fs.Write(Data, 0, Data.Length);
            fs.Close();
        }

        /// <summary>
        /// Produces a 1.0 document end to end and returns a CfdEntity with version, certificate
        /// number, series, folio, chain, optional Sello and XML bytes. The steps must stay in this
        /// order: certificate fields and folio are set before the chain so that they are signed,
        /// text is cleaned before the chain so that the chain and the XML see the same text, and
        /// the XML is written after signing because it embeds Sello. Comprobante is changed in
        /// place.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, RetencionesEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration)
        {
            FirebirdCryptography enc;
            FacturaHandler factHand = new FacturaHandler();
            CfdEntity result = new CfdEntity();

            enc = new FirebirdCryptography();
            // The key size comes from the certificate record and is set on the helper before any
            // call that reads the key file.
            enc.PrivateKeySize = Certificado.PrivateKeyLength;
            DateTime dt = enc.GetDateOfExpiry(PrivateKeyPath);
            // The expiry date comes from the key file at PrivateKeyPath. An issue date equal to or
            // later than it throws, so equality already counts as expired. The check uses FechaExp
            // before the 65-minute shift below.
            if (Comprobante.Retenciones.FechaExp >= dt)
            {
                throw new Exception("Certificado Expiro");
            }

            // These assignments overwrite whatever the caller had in Version, NumCert, Cert, Serie
            // and FolioInt. FolioInt holds NextFolio as text, while result.Folio below keeps it as
            // a number.
            Comprobante.Retenciones.Version = "1.0";
            Comprobante.Retenciones.NumCert = Certificado.SerialNumber;
            Comprobante.Retenciones.Cert = Certificado.Data;
            Comprobante.Retenciones.Serie = Folios.Serie;
            Comprobante.Retenciones.FolioInt = Folios.NextFolio.ToString();
            // Moves FechaExp back by 65 minutes, so 12:30 becomes 11:25. The shift is applied on
            // every call, so running this method twice on the same entity moves the date back
            // twice.
            Comprobante.Retenciones.FechaExp = Comprobante.Retenciones.FechaExp.AddMinutes(-65);

            // The result is filled before cleaning, so result.Serie is the series as it came from
            // Folios, even if VerificaCaracteresEspeciales later changes the entity's copy.
            result.Version = Comprobante.Retenciones.Version;
            result.NoCertificado = Comprobante.Retenciones.NumCert;
            result.Serie = Comprobante.Retenciones.Serie;
            result.Folio = Folios.NextFolio;

            // Returns the same object it was given, with pipes and control characters removed from
            // the listed text fields. Running it before GeneraCadena keeps pipes inside values
            // from adding fields to the chain.
            Comprobante = VerificaCaracteresEspeciales(Comprobante);

            // The chain uses CantidadDecimalesEnCFD, the same setting that is passed to
            // generateXML below, so amounts have identical text in the signed chain and in the
            // XML.
            Comprobante.CadenaOriginal = GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            result.CadenaOriginal = Comprobante.CadenaOriginal;


            // Signing is optional. When SellarComprobante is false, Sello keeps whatever the
            // entity already held, which generateXML writes if non-empty, and result.Sello stays
            // unset.
            if (Configuration.SellarComprobante)
            {
                Comprobante.Retenciones.Sello = enc.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                result.Sello = Comprobante.Retenciones.Sello;
            }

            result.Xml = generateXML(Comprobante, Configuration.CantidadDecimalesEnCFD);
            // Without an XmlFilePath the XML is only returned as bytes, and result.CFDXML is not
            // filled.
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                factHand.GrabarArchivoXml(XmlFilePath, result.Xml);

                result.CFDXML = factHand.GetArchivoXmlEx(result.Xml);
                // Anything before the first '<' of the read-back text is dropped. An index of 0
                // leaves the string as it is, and so does -1, meaning no '<' at all, because the
                // test is index > 0.
                int index = result.CFDXML.IndexOf("<");
                if (index > 0)
                {
                    result.CFDXML = result.CFDXML.Substring(index, result.CFDXML.Length - index);
                }
            }

            return result;
        }

        /// <summary>
        /// Same pipeline as GeneraFacturaEx for the 2.0 layout. Version becomes 2.0, the chain
        /// comes from GeneraCadena20, Sello from EncryptDataSHA256 instead of EncryptDataSHA1, and
        /// the XML from generateXML20. The expiry check, the 65-minute shift, the cleaning and the
        /// file handling are the same.
        /// </summary>
        public CfdEntity GeneraFacturaEx20(CertificadoEntity Certificado, FoliosEntity Folios, RetencionesEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration)
        {
            FirebirdCryptography enc;
            FacturaHandler factHand = new FacturaHandler();
            CfdEntity result = new CfdEntity();

            enc = new FirebirdCryptography();
            enc.PrivateKeySize = Certificado.PrivateKeyLength;
            DateTime dt = enc.GetDateOfExpiry(PrivateKeyPath);
            if (Comprobante.Retenciones.FechaExp >= dt)
            {
                throw new Exception("Certificado Expiro");
            }

            Comprobante.Retenciones.Version = "2.0";
            Comprobante.Retenciones.NumCert = Certificado.SerialNumber;
            Comprobante.Retenciones.Cert = Certificado.Data;
            Comprobante.Retenciones.Serie = Folios.Serie;
            Comprobante.Retenciones.FolioInt = Folios.NextFolio.ToString();
            // The same 65-minute shift as in the 1.0 pipeline, applied after the expiry check and
            // before the date is read for the chain.
            Comprobante.Retenciones.FechaExp = Comprobante.Retenciones.FechaExp.AddMinutes(-65);

            result.Version = Comprobante.Retenciones.Version;
            result.NoCertificado = Comprobante.Retenciones.NumCert;
            result.Serie = Comprobante.Retenciones.Serie;
            result.Folio = Folios.NextFolio;

            Comprobante = VerificaCaracteresEspeciales(Comprobante);

            // GeneraCadena20 must match generateXML20 field for field, and both read the entity
            // that was just cleaned and stamped.
            Comprobante.CadenaOriginal = GeneraCadena20(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);
            result.CadenaOriginal = Comprobante.CadenaOriginal;


            if (Configuration.SellarComprobante)
            {
                // Sello here comes from the SHA-256 signing call, while the 1.0 pipeline uses the
                // SHA-1 call. Both sign the chain just built, together with the key file.
                Comprobante.Retenciones.Sello = enc.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
                result.Sello = Comprobante.Retenciones.Sello;
            }

            // The 2.0 writer embeds the Sello computed above and the NoCertificado and Certificado
            // values stamped at the start.
            result.Xml = generateXML20(Comprobante, Configuration.CantidadDecimalesEnCFD);
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                factHand.GrabarArchivoXml(XmlFilePath, result.Xml);

                result.CFDXML = factHand.GetArchivoXmlEx(result.Xml);
                int index = result.CFDXML.IndexOf("<");
                if (index > 0)
                {
                    result.CFDXML = result.CFDXML.Substring(index, result.CFDXML.Length - index);
                }
            }

            return result;
        }

        /// <summary>
        /// Builds the 1.0 pipe-delimited chain from the entity, not from the XML. Fields are
        /// appended in a fixed order to _fields, AddToList drops empty ones, and the result is two
        /// pipes, the fields joined by single pipes, and two more pipes. Amounts use the same N
        /// format and separator stripping as the XML writer.
        /// </summary>
        public string GeneraCadena(RetencionesEntity retencion, Int16 CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string cadena = string.Empty;
            string format = string.Format("N{0}", CantidadDecimales);

            try
            {
                // A new list on every call, so nothing from an earlier build on this instance gets
                // into this chain.
                _fields = new List<string>();

                // Header fields go in this order: Version, NumCert, FolioInt, the date, CveRetenc,
                // DescRetenc. Cert, Sello and Serie are not part of the chain.
                AddToList(retencion.Retenciones.Version);
                AddToList(retencion.Retenciones.NumCert);
                AddToList(retencion.Retenciones.FolioInt);
                // The -06:00 suffix is added before the emptiness test, so this slot is never
                // dropped. An empty FechaFormatted still contributes -06:00 on its own.
                AddToList(retencion.Retenciones.FechaFormatted + "-06:00");
                AddToList(retencion.Retenciones.CveRetenc);
                AddToList(retencion.Retenciones.DescRetenc);


                // Emisor is dereferenced without a null check, so a null Emisor throws here. Each
                // of its three fields is dropped when empty.
                AddToList(retencion.Emisor.RFCEmisor);
                AddToList(retencion.Emisor.NomDenRazSocE);
                AddToList(retencion.Emisor.CURPE);

                // Receptor adds nothing unless Nacionalidad has text, the same gate the XML writer
                // uses. Nacionalidad itself is the first field added.
                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    AddToList(retencion.Receptor.Nacionalidad);
                    // As in the XML writer, the Nacionalidad text chooses the national or the
                    // foreign fields.
                    if (string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Nacional != null)
                    {
                        AddToList(retencion.Receptor.Nacional.RFCRecep);
                        AddToList(retencion.Receptor.Nacional.NomDenRazSocR);
                        AddToList(retencion.Receptor.Nacional.CURPR);
                    }
                    else if(!string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Extranjero != null)
                    {
                        AddToList(retencion.Receptor.Extranjero.NumRegIdTrib);
                        AddToList(retencion.Receptor.Extranjero.NomDenRazSocR);
                    }
                }

                // Period values go through ToString and AddToList, so they appear whenever Periodo
                // is set, trimmed like every other field.
                if(retencion.Periodo != null)
                {
                    AddToList(retencion.Periodo.MesIni.ToString());
                    AddToList(retencion.Periodo.MesFin.ToString());
                    AddToList(retencion.Periodo.Ejerc.ToString());
                }

                if(retencion.Totales != null)
                {
                    // An amount of exactly -0.01 becomes an empty string, which AddToList drops,
                    // so the slot disappears from the chain. Example with N2: MontoTotOperacion
                    // 1500 adds 1500.00, and a MontoTotGrav of -0.01 adds nothing.
                    AddToList(retencion.Totales.MontoTotOperacion != -0.01M ? retencion.Totales.MontoTotOperacion.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotGrav != -0.01M ? retencion.Totales.MontoTotGrav.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotExent != -0.01M ? retencion.Totales.MontoTotExent.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontTotRet != -0.01M ? retencion.Totales.MontTotRet.ToString(format).Replace(",", "") : "");

                    if (retencion.Totales.ImpuestosRetenidos != null && retencion.Totales.ImpuestosRetenidos.Count > 0)
                    {
                        // For each ImpRetenidos entry the chain order is BaseRet, Impuesto,
                        // MontoRet, TipoPagoRet. This differs from the attribute order in the XML;
                        // it is the chain order that Sello covers.
                        foreach (ImpRetenidos item in retencion.Totales.ImpuestosRetenidos)
                        {
                            AddToList(item.BaseRet != -0.01M ? item.BaseRet.ToString(format).Replace(",", "") : "");
                            AddToList(item.Impuesto);
                            AddToList(item.MontoRet != -0.01M ? item.MontoRet.ToString(format).Replace(",", "") : "");
                            AddToList(item.TipoPagoRet);
                        }
                    }

                }

                // Complements are added in list order with no per-type flags, so every entry
                // contributes its fields, including entries that the XML writer's first-pass
                // checks would not declare.
                if(retencion.Complementos != null && retencion.Complementos.Count > 0)
                {
                    foreach(IComplementoEntity item in retencion.Complementos)
                    {
                        switch (item.Tipo)
                        {
                            // Each case casts with as. As in the XML writer, Tipo must match the
                            // concrete class, or the first member access throws.
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                EnajenacionDeAccionesEntity ena = item as EnajenacionDeAccionesEntity;
                                AddToList(ena.Version);
                                AddToList(ena.ContratoIntermediacion);
                                AddToList(ena.Ganancia != -0.01M ? ena.Ganancia.ToString(format).Replace(",", "") : "");
                                AddToList(ena.Perdida != -0.01M ? ena.Perdida.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.DIVIDENDOS:
                                DividendosEntity div = item as DividendosEntity;
                                AddToList(div.Version);
                                // DividOUtil is added whenever the object exists, without
                                // requiring CveTipDivOUtil. An empty CveTipDivOUtil is simply
                                // dropped by AddToList.
                                if(div.DividOUtil != null)
                                {
                                    AddToList(div.DividOUtil.CveTipDivOUtil);
                                    AddToList(div.DividOUtil.MontISRAcredRetMexico != -0.01M ? div.DividOUtil.MontISRAcredRetMexico.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontISRAcredRetExtranjero != -0.01M ? div.DividOUtil.MontISRAcredRetExtranjero.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontRetExtDivExt != -0.01M ? div.DividOUtil.MontRetExtDivExt.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.TipoSocDistrDiv);
                                    AddToList(div.DividOUtil.MontISRAcredNal != -0.01M ? div.DividOUtil.MontISRAcredNal.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontDivAcumNal != -0.01M ? div.DividOUtil.MontDivAcumNal.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontDivAcumExt != -0.01M ? div.DividOUtil.MontDivAcumExt.ToString(format).Replace(",", "") : "");
                                }
                                // Remanente contributes at most ProporcionRem, and nothing when
                                // that is -0.01.
                                if(div.Remanente != null)
                                {
                                    AddToList(div.Remanente.ProporcionRem != -0.01M ? div.Remanente.ProporcionRem.ToString(format).Replace(",", ""): "");
                                }
                                break;
                            // Seven fields in XML attribute order. Text values vanish when empty,
                            // and amounts vanish when they are exactly -0.01.
                            case TipoComplementos.INTERESES:
                                InteresesEntity int1 = item as InteresesEntity;
                                AddToList(int1.Version);
                                AddToList(int1.SistFinanciero);
                                AddToList(int1.RetiroAORESRetInt);
                                AddToList(int1.OperFinancDerivad);
                                AddToList(int1.MontIntNominal != -0.01M ? int1.MontIntNominal.ToString(format).Replace(",", "") : "");
                                AddToList(int1.MontIntReal != -0.01M ? int1.MontIntReal.ToString(format).Replace(",", "") : "");
                                AddToList(int1.Perdida != -0.01M ? int1.Perdida.ToString(format).Replace(",", "") : "");
                                break;
                            // Eight fields in XML attribute order. Optional amounts and the
                            // description vanish from the chain when they are -0.01 or empty.
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                ArrendamientoenfideicomisoEntity aenefid = item as ArrendamientoenfideicomisoEntity;
                                AddToList(aenefid.Version);
                                AddToList(aenefid.PagProvEfecPorFiduc != -0.01M ? aenefid.PagProvEfecPorFiduc.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.RendimFideicom != -0.01M ? aenefid.RendimFideicom.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.DeduccCorresp != -0.01M ? aenefid.DeduccCorresp.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontTotRet != -0.01M ? aenefid.MontTotRet.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontResFiscDistFibras != -0.01M ? aenefid.MontResFiscDistFibras.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontOtrosConceptDistr != -0.01M ? aenefid.MontOtrosConceptDistr.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.DescrMontOtrosConceptDistr);
                                break;
                            // When both NoBeneficiario and Beneficiario are set, the
                            // NoBeneficiario fields come first, as in the XML.
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                PagosaextranjerosEntity pagosaex = item as PagosaextranjerosEntity;
                                AddToList(pagosaex.Version);
                                AddToList(pagosaex.EsBenefEfectDelCobro);
                                if(pagosaex.NoBeneficiario != null)
                                {
                                    AddToList(pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc);
                                    AddToList(pagosaex.NoBeneficiario.ConceptoPago);
                                    AddToList(pagosaex.NoBeneficiario.DescripcionConcepto);
                                }
                                if(pagosaex.Beneficiario != null)
                                {
                                    AddToList(pagosaex.Beneficiario.RFC);
                                    AddToList(pagosaex.Beneficiario.CURP);
                                    AddToList(pagosaex.Beneficiario.NomDenRazSocB);
                                    AddToList(pagosaex.Beneficiario.ConceptoPago);
                                    AddToList(pagosaex.Beneficiario.DescripcionConcepto);
                                }
                                break;
                            // Five fields. Each amount is subject to the -0.01 test here, although
                            // the XML writes these amounts unconditionally.
                            case TipoComplementos.PREMIOS:
                                PremiosEntity prem = item as PremiosEntity;
                                AddToList(prem.Version);
                                AddToList(prem.EntidadFederativa);
                                AddToList(prem.MontTotPago != -0.01M ? prem.MontTotPago.ToString(format).Replace(",", "") : "");
                                AddToList(prem.MontTotPagoGrav != -0.01M ? prem.MontTotPagoGrav.ToString(format).Replace(",", "") : "");
                                AddToList(prem.MontTotPagoExent != -0.01M ? prem.MontTotPagoExent.ToString(format).Replace(",", "") : "");
                                break;
                            // The three parts are added in the same order the XML writer uses:
                            // IngresosOEntradas, DeduccOSalidas, then RetEfectFideicomiso. Each
                            // part is skipped when its object is null.
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                FideicomisonoempresarialEntity fideico = item as FideicomisonoempresarialEntity;
                                AddToList(fideico.Version);
                                if(fideico.IngresosOEntradas != null)
                                {
                                    AddToList(fideico.IngresosOEntradas.MontTotEntradasPeriodo != -0.01M ? fideico.IngresosOEntradas.MontTotEntradasPeriodo.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.IngresosOEntradas.PartPropAcumDelFideicom != -0.01M ? fideico.IngresosOEntradas.PartPropAcumDelFideicom.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.IngresosOEntradas.PropDelMontTot != -0.01M ? fideico.IngresosOEntradas.PropDelMontTot.ToString(format).Replace(",", "") : "");
                                    if(fideico.IngresosOEntradas.IntegracIngresos != null)
                                    {
                                        AddToList(fideico.IngresosOEntradas.IntegracIngresos.Concepto);
                                    }
                                }
                                if(fideico.DeduccOSalidas != null)
                                {
                                    AddToList(fideico.DeduccOSalidas.MontTotEgresPeriodo != -0.01M ? fideico.DeduccOSalidas.MontTotEgresPeriodo.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.DeduccOSalidas.PartPropDelFideicom != -0.01M ? fideico.DeduccOSalidas.PartPropDelFideicom.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.DeduccOSalidas.PropDelMontTot != -0.01M ? fideico.DeduccOSalidas.PropDelMontTot.ToString(format).Replace(",", "") : "");
                                    if(fideico.DeduccOSalidas.IntegracEgresos != null)
                                    {
                                        // Added straight to _fields, bypassing AddToList. This
                                        // Concepto is not trimmed and keeps its slot even when
                                        // empty, and a null becomes an empty slot in string.Join.
                                        _fields.Add(fideico.DeduccOSalidas.IntegracEgresos.Concepto);
                                    }
                                }
                                if(fideico.RetEfectFideicomiso != null)
                                {
                                    // DescRetRelPagFideic on the next line is also added directly,
                                    // so it is not dropped when empty; it is trimmed as in the XML.
                                    AddToList(Convert.ToDecimal(fideico.RetEfectFideicomiso.MontRetRelPagFideic) != -0.01M ? fideico.RetEfectFideicomiso.MontRetRelPagFideic.ToString(format).Replace(",", "") : "");
                                    _fields.Add(fideico.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                }
                                break;
                            // Ten fields in XML attribute order. The two HuboRetiros values go
                            // through AddToList and vanish when empty.
                            case TipoComplementos.PLANES_DE_RETIRO:
                                PlanesderetiroEntity plaret = item as PlanesderetiroEntity;
                                AddToList(plaret.Version);
                                AddToList(plaret.SistemaFinanc);
                                AddToList(plaret.MontTotAportAnioInmAnterior != -0.01M ? plaret.MontTotAportAnioInmAnterior.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontIntRealesDevengAniooInmAnt != -0.01M ? plaret.MontIntRealesDevengAniooInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.HuboRetirosAnioInmAntPer);
                                AddToList(plaret.MontTotRetiradoAnioInmAntPer != -0.01M ? plaret.MontTotRetiradoAnioInmAntPer.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontTotExentRetiradoAnioInmAnt != -0.01M ? plaret.MontTotExentRetiradoAnioInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontTotExedenteAnioInmAnt != -0.01M ? plaret.MontTotExedenteAnioInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.HuboRetirosAnioInmAnt);
                                AddToList(plaret.MontTotRetiradoAnioInmAnt != -0.01M ? plaret.MontTotRetiradoAnioInmAnt.ToString(format).Replace(",", "") : "");
                                break;
                            // Eight fields matching the XML order, from Version through
                            // NumContrato, each dropped when empty or -0.01.
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                IntereseshipotecariosEntity inthipotecarios = item as IntereseshipotecariosEntity;
                                AddToList(inthipotecarios.Version);
                                AddToList(inthipotecarios.CreditoDeInstFinanc);
                                AddToList(inthipotecarios.SaldoInsoluto != -0.01M ? inthipotecarios.SaldoInsoluto.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.PropDeducDelCredit != -0.01M ? inthipotecarios.PropDeducDelCredit.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntNominalesDev != -0.01M ? inthipotecarios.MontTotIntNominalesDev.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntNominalesDevYPag != -0.01M ? inthipotecarios.MontTotIntNominalesDevYPag.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntRealPagDeduc != -0.01M ? inthipotecarios.MontTotIntRealPagDeduc.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.NumContrato);
                                break;
                            // Three fields: Version and the two amounts, each amount dropped at
                            // -0.01.
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                OperacionesconderivadosEntity opercderiv = item as OperacionesconderivadosEntity;
                                AddToList(opercderiv.Version);
                                AddToList(opercderiv.MontGanAcum != -0.01M ? opercderiv.MontGanAcum.ToString(format).Replace(",", "") : "");
                                AddToList(opercderiv.MontPerdDed != -0.01M ? opercderiv.MontPerdDed.ToString(format).Replace(",", "") : "");
                                break;
                            // All four values, NomFideicom included, go through AddToList, so an
                            // absent NomFideicom simply leaves no slot.
                            case TipoComplementos.SECTOR_FINANCIERO:
                                SectorFinancieroEntity secfinac = item as SectorFinancieroEntity;
                                AddToList(secfinac.Version);
                                AddToList(secfinac.IdFideicom);
                                AddToList(secfinac.NomFideicom);
                                AddToList(secfinac.DescripFideicom);
                                break;
                        }
                    }
                }

                // Example: fields 1.0, 00001 and 15 give ||1.0|00001|15||. With no fields at all
                // the result is four pipes.
                cadena = "||" + string.Join("|", _fields.ToArray()) + "||";
            }


            catch (Exception ex)
            {
                throw ex;
            }
            return cadena;
        }

        /// <summary>
        /// Builds the 2.0 chain the same way as GeneraCadena. It adds LugarExpRetenc after the
        /// date, RegimenFiscalE instead of CURPE, DomicilioFiscalR after CURPR, and
        /// UtilidadBimestral and ISRCorrespondiente after the totals. It reads MesIniSAT, MesFinSAT
        /// and TipoPagoRetSAT, and the date has no suffix. Complements are added exactly as in
        /// GeneraCadena.
        /// </summary>
        public string GeneraCadena20(RetencionesEntity retencion, Int16 CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string cadena = string.Empty;
            string format = string.Format("N{0}", CantidadDecimales);

            try
            {
                // Replaces the shared list, so a chain built earlier by GeneraCadena on the same
                // instance does not carry over.
                _fields = new List<string>();

                AddToList(retencion.Retenciones.Version);
                AddToList(retencion.Retenciones.NumCert);
                AddToList(retencion.Retenciones.FolioInt);
                // No offset suffix here, matching the FechaExp attribute of generateXML20. Unlike
                // the 1.0 chain, an empty date now leaves no slot at all.
                AddToList(retencion.Retenciones.FechaFormatted);
                // LugarExpRetenc sits between the date and CveRetenc, the same relative place it
                // has among the XML attributes.
                AddToList(retencion.Retenciones.LugarExpRetenc);
                AddToList(retencion.Retenciones.CveRetenc);
                AddToList(retencion.Retenciones.DescRetenc);

                // Emisor is still read without a null check. Its third field is now
                // RegimenFiscalE, matching the 2.0 XML.
                AddToList(retencion.Emisor.RFCEmisor);
                AddToList(retencion.Emisor.NomDenRazSocE);
                AddToList(retencion.Emisor.RegimenFiscalE);

                if (retencion.Receptor != null && !string.IsNullOrEmpty(retencion.Receptor.Nacionalidad))
                {
                    AddToList(retencion.Receptor.Nacionalidad);
                    // Same national-or-foreign test as the XML writer: trimmed, upper-cased text
                    // equal to NACIONAL selects Nacional, and anything else selects Extranjero.
                    if (string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Nacional != null)
                    {
                        AddToList(retencion.Receptor.Nacional.RFCRecep);
                        AddToList(retencion.Receptor.Nacional.NomDenRazSocR);
                        AddToList(retencion.Receptor.Nacional.CURPR);
                        // DomicilioFiscalR is the fourth national field and is dropped when empty,
                        // mirroring its optional attribute.
                        AddToList(retencion.Receptor.Nacional.DomicilioFiscalR);
                    }
                    else if (!string.Equals("NACIONAL", retencion.Receptor.Nacionalidad.Trim().ToUpper()) && retencion.Receptor.Extranjero != null)
                    {
                        AddToList(retencion.Receptor.Extranjero.NumRegIdTrib);
                        AddToList(retencion.Receptor.Extranjero.NomDenRazSocR);
                    }
                }

                if (retencion.Periodo != null)
                {
                    // The SAT-suffixed month properties, the same ones generateXML20 writes.
                    AddToList(retencion.Periodo.MesIniSAT.ToString());
                    AddToList(retencion.Periodo.MesFinSAT.ToString());
                    AddToList(retencion.Periodo.Ejerc.ToString());
                }

                if (retencion.Totales != null)
                {
                    AddToList(retencion.Totales.MontoTotOperacion != -0.01M ? retencion.Totales.MontoTotOperacion.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotGrav != -0.01M ? retencion.Totales.MontoTotGrav.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontoTotExent != -0.01M ? retencion.Totales.MontoTotExent.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.MontTotRet != -0.01M ? retencion.Totales.MontTotRet.ToString(format).Replace(",", "") : "");
                    // Only positive values are added, matching the XML test. UtilidadBimestral 0
                    // leaves no slot, while 250.5 with N2 adds 250.50.
                    AddToList(retencion.Totales.UtilidadBimestral > 0m ? retencion.Totales.UtilidadBimestral.ToString(format).Replace(",", "") : "");
                    AddToList(retencion.Totales.ISRCorrespondiente > 0m ? retencion.Totales.ISRCorrespondiente.ToString(format).Replace(",", "") : "");

                    if (retencion.Totales.ImpuestosRetenidos != null && retencion.Totales.ImpuestosRetenidos.Count > 0)
                    {
                        foreach (ImpRetenidos item in retencion.Totales.ImpuestosRetenidos)
                        {
                            AddToList(item.BaseRet != -0.01M ? item.BaseRet.ToString(format).Replace(",", "") : "");
                            AddToList(item.Impuesto);
                            AddToList(item.MontoRet != -0.01M ? item.MontoRet.ToString(format).Replace(",", "") : "");
                            // The payment type comes from TipoPagoRetSAT, the same property
                            // generateXML20 writes; the field order per entry is unchanged from
                            // the 1.0 chain.
                            AddToList(item.TipoPagoRetSAT);
                        }
                    }

                }

                // From here on, the complement handling is the same as in GeneraCadena, field for
                // field.
                if (retencion.Complementos != null && retencion.Complementos.Count > 0)
                {
                    foreach (IComplementoEntity item in retencion.Complementos)
                    {
                        switch (item.Tipo)
                        {
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                EnajenacionDeAccionesEntity ena = item as EnajenacionDeAccionesEntity;
                                AddToList(ena.Version);
                                AddToList(ena.ContratoIntermediacion);
                                AddToList(ena.Ganancia != -0.01M ? ena.Ganancia.ToString(format).Replace(",", "") : "");
                                AddToList(ena.Perdida != -0.01M ? ena.Perdida.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.DIVIDENDOS:
                                DividendosEntity div = item as DividendosEntity;
                                AddToList(div.Version);
                                if (div.DividOUtil != null)
                                {
                                    AddToList(div.DividOUtil.CveTipDivOUtil);
                                    AddToList(div.DividOUtil.MontISRAcredRetMexico != -0.01M ? div.DividOUtil.MontISRAcredRetMexico.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontISRAcredRetExtranjero != -0.01M ? div.DividOUtil.MontISRAcredRetExtranjero.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontRetExtDivExt != -0.01M ? div.DividOUtil.MontRetExtDivExt.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.TipoSocDistrDiv);
                                    AddToList(div.DividOUtil.MontISRAcredNal != -0.01M ? div.DividOUtil.MontISRAcredNal.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontDivAcumNal != -0.01M ? div.DividOUtil.MontDivAcumNal.ToString(format).Replace(",", "") : "");
                                    AddToList(div.DividOUtil.MontDivAcumExt != -0.01M ? div.DividOUtil.MontDivAcumExt.ToString(format).Replace(",", "") : "");
                                }
                                if (div.Remanente != null)
                                {
                                    AddToList(div.Remanente.ProporcionRem != -0.01M ? div.Remanente.ProporcionRem.ToString(format).Replace(",", "") : "");
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                InteresesEntity int1 = item as InteresesEntity;
                                AddToList(int1.Version);
                                AddToList(int1.SistFinanciero);
                                AddToList(int1.RetiroAORESRetInt);
                                AddToList(int1.OperFinancDerivad);
                                AddToList(int1.MontIntNominal != -0.01M ? int1.MontIntNominal.ToString(format).Replace(",", "") : "");
                                AddToList(int1.MontIntReal != -0.01M ? int1.MontIntReal.ToString(format).Replace(",", "") : "");
                                AddToList(int1.Perdida != -0.01M ? int1.Perdida.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                ArrendamientoenfideicomisoEntity aenefid = item as ArrendamientoenfideicomisoEntity;
                                AddToList(aenefid.Version);
                                AddToList(aenefid.PagProvEfecPorFiduc != -0.01M ? aenefid.PagProvEfecPorFiduc.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.RendimFideicom != -0.01M ? aenefid.RendimFideicom.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.DeduccCorresp != -0.01M ? aenefid.DeduccCorresp.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontTotRet != -0.01M ? aenefid.MontTotRet.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontResFiscDistFibras != -0.01M ? aenefid.MontResFiscDistFibras.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.MontOtrosConceptDistr != -0.01M ? aenefid.MontOtrosConceptDistr.ToString(format).Replace(",", "") : "");
                                AddToList(aenefid.DescrMontOtrosConceptDistr);
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                PagosaextranjerosEntity pagosaex = item as PagosaextranjerosEntity;
                                AddToList(pagosaex.Version);
                                AddToList(pagosaex.EsBenefEfectDelCobro);
                                if (pagosaex.NoBeneficiario != null)
                                {
                                    AddToList(pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc);
                                    AddToList(pagosaex.NoBeneficiario.ConceptoPago);
                                    AddToList(pagosaex.NoBeneficiario.DescripcionConcepto);
                                }
                                if (pagosaex.Beneficiario != null)
                                {
                                    AddToList(pagosaex.Beneficiario.RFC);
                                    AddToList(pagosaex.Beneficiario.CURP);
                                    AddToList(pagosaex.Beneficiario.NomDenRazSocB);
                                    AddToList(pagosaex.Beneficiario.ConceptoPago);
                                    AddToList(pagosaex.Beneficiario.DescripcionConcepto);
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                PremiosEntity prem = item as PremiosEntity;
                                AddToList(prem.Version);
                                AddToList(prem.EntidadFederativa);
                                AddToList(prem.MontTotPago != -0.01M ? prem.MontTotPago.ToString(format).Replace(",", "") : "");
                                AddToList(prem.MontTotPagoGrav != -0.01M ? prem.MontTotPagoGrav.ToString(format).Replace(",", "") : "");
                                AddToList(prem.MontTotPagoExent != -0.01M ? prem.MontTotPagoExent.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                FideicomisonoempresarialEntity fideico = item as FideicomisonoempresarialEntity;
                                AddToList(fideico.Version);
                                if (fideico.IngresosOEntradas != null)
                                {
                                    AddToList(fideico.IngresosOEntradas.MontTotEntradasPeriodo != -0.01M ? fideico.IngresosOEntradas.MontTotEntradasPeriodo.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.IngresosOEntradas.PartPropAcumDelFideicom != -0.01M ? fideico.IngresosOEntradas.PartPropAcumDelFideicom.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.IngresosOEntradas.PropDelMontTot != -0.01M ? fideico.IngresosOEntradas.PropDelMontTot.ToString(format).Replace(",", "") : "");
                                    if (fideico.IngresosOEntradas.IntegracIngresos != null)
                                    {
                                        AddToList(fideico.IngresosOEntradas.IntegracIngresos.Concepto);
                                    }
                                }
                                if (fideico.DeduccOSalidas != null)
                                {
                                    AddToList(fideico.DeduccOSalidas.MontTotEgresPeriodo != -0.01M ? fideico.DeduccOSalidas.MontTotEgresPeriodo.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.DeduccOSalidas.PartPropDelFideicom != -0.01M ? fideico.DeduccOSalidas.PartPropDelFideicom.ToString(format).Replace(",", "") : "");
                                    AddToList(fideico.DeduccOSalidas.PropDelMontTot != -0.01M ? fideico.DeduccOSalidas.PropDelMontTot.ToString(format).Replace(",", "") : "");
                                    if (fideico.DeduccOSalidas.IntegracEgresos != null)
                                    {
                                        // A direct Add again: untrimmed, and kept as an empty slot
                                        // when the value is empty or null.
                                        _fields.Add(fideico.DeduccOSalidas.IntegracEgresos.Concepto);
                                    }
                                }
                                if (fideico.RetEfectFideicomiso != null)
                                {
                                    AddToList(Convert.ToDecimal(fideico.RetEfectFideicomiso.MontRetRelPagFideic) != -0.01M ? fideico.RetEfectFideicomiso.MontRetRelPagFideic.ToString(format).Replace(",", "") : "");
                                    // This is also added directly, so an empty description still
                                    // produces an empty slot. It is trimmed as in the XML.
                                    _fields.Add(fideico.RetEfectFideicomiso.DescRetRelPagFideic.Trim());
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                PlanesderetiroEntity plaret = item as PlanesderetiroEntity;
                                AddToList(plaret.Version);
                                AddToList(plaret.SistemaFinanc);
                                AddToList(plaret.MontTotAportAnioInmAnterior != -0.01M ? plaret.MontTotAportAnioInmAnterior.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontIntRealesDevengAniooInmAnt != -0.01M ? plaret.MontIntRealesDevengAniooInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.HuboRetirosAnioInmAntPer);
                                AddToList(plaret.MontTotRetiradoAnioInmAntPer != -0.01M ? plaret.MontTotRetiradoAnioInmAntPer.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontTotExentRetiradoAnioInmAnt != -0.01M ? plaret.MontTotExentRetiradoAnioInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.MontTotExedenteAnioInmAnt != -0.01M ? plaret.MontTotExedenteAnioInmAnt.ToString(format).Replace(",", "") : "");
                                AddToList(plaret.HuboRetirosAnioInmAnt);
                                AddToList(plaret.MontTotRetiradoAnioInmAnt != -0.01M ? plaret.MontTotRetiradoAnioInmAnt.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                IntereseshipotecariosEntity inthipotecarios = item as IntereseshipotecariosEntity;
                                AddToList(inthipotecarios.Version);
                                AddToList(inthipotecarios.CreditoDeInstFinanc);
                                AddToList(inthipotecarios.SaldoInsoluto != -0.01M ? inthipotecarios.SaldoInsoluto.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.PropDeducDelCredit != -0.01M ? inthipotecarios.PropDeducDelCredit.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntNominalesDev != -0.01M ? inthipotecarios.MontTotIntNominalesDev.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntNominalesDevYPag != -0.01M ? inthipotecarios.MontTotIntNominalesDevYPag.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.MontTotIntRealPagDeduc != -0.01M ? inthipotecarios.MontTotIntRealPagDeduc.ToString(format).Replace(",", "") : "");
                                AddToList(inthipotecarios.NumContrato);
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                OperacionesconderivadosEntity opercderiv = item as OperacionesconderivadosEntity;
                                AddToList(opercderiv.Version);
                                AddToList(opercderiv.MontGanAcum != -0.01M ? opercderiv.MontGanAcum.ToString(format).Replace(",", "") : "");
                                AddToList(opercderiv.MontPerdDed != -0.01M ? opercderiv.MontPerdDed.ToString(format).Replace(",", "") : "");
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                SectorFinancieroEntity secfinac = item as SectorFinancieroEntity;
                                AddToList(secfinac.Version);
                                AddToList(secfinac.IdFideicom);
                                AddToList(secfinac.NomFideicom);
                                AddToList(secfinac.DescripFideicom);
                                break;
                        }
                    }
                }

                // Same wrapping as in GeneraCadena: two pipes at each end and one pipe between
                // fields.
                cadena = "||" + string.Join("|", _fields.ToArray()) + "||";
            }


            catch (Exception ex)
            {
                throw ex;
            }
            return cadena;
        }



        /// <summary>
        /// Central filter for chain fields. Null and empty strings leave no slot, and other values
        /// are trimmed. A value made only of spaces passes the test, trims to empty and is still
        /// added, giving an empty slot between two pipes, because the test runs before Trim.
        /// </summary>
        private void AddToList(string field)
        {
            if (!string.IsNullOrEmpty(field))
            {
                _fields.Add(field.Trim());
            }
        }

        /// <summary>
        /// The s pattern gives the sortable form yyyy-MM-ddTHH:mm:ss, with no offset and no
        /// fractional seconds.
        /// </summary>
        public string FormatDateISO8601(DateTime dDate)
        {
            return dDate.ToString("s").Replace(' ', 'T').Replace('/', '-');
        }


        /// <summary>
        /// Sends one UUID, the credentials and the key material to cancela_uuid on a SOAP client,
        /// picking the production or test client by produccion. The returned text must start with
        /// OK in any letter case, in which case the whole text is returned. Any other result,
        /// including an empty one, throws an exception that carries it.
        /// </summary>
        public string ComercioDigitalCancelaCFDIRetencion(string username, string password, string RFC, string UUID, string PassPrivada, byte[] Key, byte[] Cer, bool produccion)
        {
            byte[] xml_SAT;
            string result = "";
            if (produccion)
            {
                CFDIComercioDigitalCancelaRetenProduccion.Soap cfdi = new CFDIComercioDigitalCancelaRetenProduccion.Soap();
                // The eighth argument is the negation of produccion. Both branches pass the same
                // arguments and differ only in the client class.
                result = cfdi.cancela_uuid(username, password, RFC, UUID, PassPrivada, Key, Cer, !produccion, out xml_SAT);
            }
            else
            {
                CFDIComercioDigitalCancelaRetenPruebas.Soap cfdi = new CFDIComercioDigitalCancelaRetenPruebas.Soap();
                result = cfdi.cancela_uuid(username, password, RFC, UUID, PassPrivada, Key, Cer, !produccion, out xml_SAT);
            }

            // string.Compare with ignoreCase true, so ok or Ok also count. An empty result skips
            // the Substring call and goes straight to the exception.
            if (result != string.Empty && string.Compare(result.Substring(0, 2), "OK", true) == 0)
            {
                return result;
            }
            else
            {
                throw new Exception(string.Format("ComercioDigital.Resultado: {0}", result));
            }
        }
        /// <summary>
        /// Sends one UUID with certificate bytes, key bytes and key password to cancelar on a SOAP
        /// client chosen by produccion. The first entry of resultados decides: status 200 returns
        /// OK, and any other status returns that entry's mensaje. With no resultados, or a null
        /// first entry, the response's own mensaje is returned. Failures come back as text, not as
        /// exceptions.
        /// </summary>
        public string SolucionFactibleCancelarCFDIRetencion(string usr, string pass, string PassPrivada, string RFC, string UUID, byte[] Key, byte[] Cer, bool produccion)
        {

            if (produccion)
            {
                CFDISolucionFactible.Timbrado timbrado = new CFDISolucionFactible.Timbrado();
                // The single UUID is wrapped in a one-element array, so only the first result
                // entry is ever inspected.
                CFDISolucionFactible.CFDICancelacion respuesta = timbrado.cancelar(usr, pass, new string[] { UUID }, Cer, Key, PassPrivada);
                if (respuesta.resultados != null && respuesta.resultados[0] != null) // En caso de cancelacion by CFDI
                {
                    if (respuesta.resultados[0].status == 200)
                    {
                        return "OK";
                    }
                    return respuesta.resultados[0].mensaje;
                }//En caso de cancelacion by PAC
                return respuesta.mensaje;
            }
            else
            {
                // The test branch applies the same result handling as production, against the test
                // client.
                CFDISolucionFactibleTest.Timbrado timbrado = new CFDISolucionFactibleTest.Timbrado();
                CFDISolucionFactibleTest.CFDICancelacion respuesta = timbrado.cancelar("testing@solucionfactible.com", "TEST_PASSWORD_PLACEHOLDER", new string[] { UUID }, Cer, Key, PassPrivada);
                if (respuesta.resultados != null && respuesta.resultados[0] != null) // En caso de cancelacion by CFDI
                {
                    if (respuesta.resultados[0].status == 200)
                    {
                        return "OK";
                    }
                    return respuesta.resultados[0].mensaje;
                }//En caso de cancelacion by PAC
                return respuesta.mensaje;
            }
        }

        public string FactureHoyCancelaCFIRetencion()
        {
                return "";
        }

        /// <summary>
        /// Sends several UUIDs in one call and returns OK when no returned entry reports a status
        /// other than Cancelado. Otherwise the names of the other statuses are concatenated and
        /// thrown as the exception message.
        /// </summary>
        public string InvoiceOneCancelaCFDIRetencion(string user, string pass, string rfcEmisor, string[] UUIDs, byte[] pfxFile, string passpfx)
        {
            string result = "";
            try
            {
                // Strings that do not parse as GUIDs stay Guid.Empty in the array instead of
                // stopping the call. The array keeps the input order and length.
                Guid[] uuidGuid = new Guid[UUIDs.Length];
                for (int i = 0; i < UUIDs.Length; i++)
                {
                    Guid.TryParse(UUIDs[i], out uuidGuid[i]);
                }

                TimbreCFDI timbrecfdi = new TimbreCFDI();
                // The pfx bytes are passed through CFD3.EncodeTo64 together with their password.
                IOAcuseCancelacion response = timbrecfdi.cancelaCFDIPruebas(user, pass, rfcEmisor, uuidGuid, CFD3.EncodeTo64(pfxFile), passpfx);
                // Each entry not marked Cancelado appends its enum name with no separator, so two
                // entries with the same status produce that name twice, run together.
                for (int i = 0; i < response.ComprobantesCancelado.Length; i++)
                {
                    if (response.ComprobantesCancelado[i].Cancelado != EnumCancelado.Cancelado)
                    {
                        result += response.ComprobantesCancelado[i].Cancelado.ToString();
                    }
                }
                if (!string.IsNullOrEmpty(result))
                {
                    throw new Exception(result);
                }
                // Reached only when no entry reported another status, which includes a response
                // that lists no entries at all.
                result = "OK";
            }
            catch (Exception ex)
            {
                result = ex.Message;
                throw ex;
            }
            return result;
        }

        /// <summary>
        /// Cleans the free-text fields of the header, parties, ImpRetenidos entries and complements
        /// in place through EliminaCaracteresEspeciales, and returns the same object. A null
        /// Comprobante comes back as null, and each nested part is skipped when null. Only string
        /// fields are touched; amounts stay as they are.
        /// </summary>
        public RetencionesEntity VerificaCaracteresEspeciales(RetencionesEntity Comprobante)
        {
            if(Comprobante != null)
            {
                if(Comprobante.Emisor != null)
                {
                    // Emisor fields are cleaned before GeneraCadena reads them, so a pipe inside
                    // NomDenRazSocE cannot split it into two chain fields.
                    Comprobante.Emisor.CURPE = EliminaCaracteresEspeciales(Comprobante.Emisor.CURPE);
                    Comprobante.Emisor.NomDenRazSocE = EliminaCaracteresEspeciales(Comprobante.Emisor.NomDenRazSocE);
                    Comprobante.Emisor.RFCEmisor = EliminaCaracteresEspeciales(Comprobante.Emisor.RFCEmisor);
                }
                if(Comprobante.Receptor != null)
                {
                    Comprobante.Receptor.eMail = EliminaCaracteresEspeciales(Comprobante.Receptor.eMail);
                    // Nacionalidad is cleaned before the builders compare it with NACIONAL, so
                    // tabs or line breaks around the word are gone and the comparison sees the
                    // bare text.
                    Comprobante.Receptor.Nacionalidad = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacionalidad);
                    if(Comprobante.Receptor.Extranjero != null)
                    {
                        Comprobante.Receptor.Extranjero.NomDenRazSocR = EliminaCaracteresEspeciales(Comprobante.Receptor.Extranjero.NomDenRazSocR);
                        Comprobante.Receptor.Extranjero.NumRegIdTrib = EliminaCaracteresEspeciales(Comprobante.Receptor.Extranjero.NumRegIdTrib);
                    }
                    if(Comprobante.Receptor.Nacional != null)
                    {
                        Comprobante.Receptor.Nacional.CURPR = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.CURPR);
                        Comprobante.Receptor.Nacional.NomDenRazSocR = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.NomDenRazSocR);
                        Comprobante.Receptor.Nacional.RFCRecep = EliminaCaracteresEspeciales(Comprobante.Receptor.Nacional.RFCRecep);
                    }
                }
                if(Comprobante.Retenciones != null)
                {
                    // Serie is cleaned here as well; GeneraFacturaEx copies it from Folios just
                    // before this call, but result.Serie was taken earlier and keeps the uncleaned
                    // value.
                    Comprobante.Retenciones.CveDescripción = EliminaCaracteresEspeciales(Comprobante.Retenciones.CveDescripción);
                    Comprobante.Retenciones.CveRetenc = EliminaCaracteresEspeciales(Comprobante.Retenciones.CveRetenc);
                    Comprobante.Retenciones.DescRetenc = EliminaCaracteresEspeciales(Comprobante.Retenciones.DescRetenc);
                    Comprobante.Retenciones.Serie = EliminaCaracteresEspeciales(Comprobante.Retenciones.Serie);
                    Comprobante.Retenciones.Version = EliminaCaracteresEspeciales(Comprobante.Retenciones.Version);
                }
                if(Comprobante.Totales != null && Comprobante.Totales.ImpuestosRetenidos != null && Comprobante.Totales.ImpuestosRetenidos.Count > 0)
                {
                    // ImpRetenidos entries are cleaned one by one, and the loop changes the
                    // objects held in the list.
                    foreach(ImpRetenidos item in Comprobante.Totales.ImpuestosRetenidos)
                    {
                        item.Impuesto = EliminaCaracteresEspeciales(item.Impuesto);
                        item.TipoPagoRet = EliminaCaracteresEspeciales(item.TipoPagoRet);
                    }
                }
                if (Comprobante.Complementos != null && Comprobante.Complementos.Count > 0)
                {
                    foreach (IComplementoEntity item in Comprobante.Complementos)
                    {
                        // The same as-casts as elsewhere. Only string members of each complement
                        // are cleaned, and nested parts only when they are present.
                        switch (item.Tipo)
                        {
                            case TipoComplementos.ENAJENACION_DE_ACCIONES:
                                EnajenacionDeAccionesEntity ena = item as EnajenacionDeAccionesEntity;
                                ena.ContratoIntermediacion = EliminaCaracteresEspeciales(ena.ContratoIntermediacion);
                                ena.Version = EliminaCaracteresEspeciales(ena.Version);
                                break;
                            case TipoComplementos.DIVIDENDOS:
                                DividendosEntity div = item as DividendosEntity;
                                div.Version = EliminaCaracteresEspeciales(div.Version);
                                if(div.DividOUtil != null)
                                {
                                    div.DividOUtil.CveTipDivOUtil = EliminaCaracteresEspeciales(div.DividOUtil.CveTipDivOUtil);
                                    div.DividOUtil.TipoSocDistrDiv = EliminaCaracteresEspeciales(div.DividOUtil.TipoSocDistrDiv);
                                }
                                break;
                            case TipoComplementos.INTERESES:
                                InteresesEntity interes = item as InteresesEntity;
                                interes.OperFinancDerivad = EliminaCaracteresEspeciales(interes.OperFinancDerivad);
                                interes.RetiroAORESRetInt = EliminaCaracteresEspeciales(interes.RetiroAORESRetInt);
                                interes.SistFinanciero = EliminaCaracteresEspeciales(interes.SistFinanciero);
                                interes.Version = EliminaCaracteresEspeciales(interes.Version);
                                break;
                            case TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO:
                                ArrendamientoenfideicomisoEntity arrenamientef = item as ArrendamientoenfideicomisoEntity;
                                arrenamientef.DescrMontOtrosConceptDistr = EliminaCaracteresEspeciales(arrenamientef.DescrMontOtrosConceptDistr);
                                arrenamientef.Version = EliminaCaracteresEspeciales(arrenamientef.Version);
                                break;
                            case TipoComplementos.PAGOS_A_EXTRANJEROS:
                                PagosaextranjerosEntity pagosaex = item as PagosaextranjerosEntity;
                                pagosaex.EsBenefEfectDelCobro = EliminaCaracteresEspeciales(pagosaex.EsBenefEfectDelCobro);
                                pagosaex.Version = EliminaCaracteresEspeciales(pagosaex.Version);
                                if(pagosaex.NoBeneficiario != null)
                                {
                                    pagosaex.NoBeneficiario.ConceptoPago = EliminaCaracteresEspeciales(pagosaex.NoBeneficiario.ConceptoPago);
                                    pagosaex.NoBeneficiario.DescripcionConcepto = EliminaCaracteresEspeciales(pagosaex.NoBeneficiario.DescripcionConcepto);
                                    pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc = EliminaCaracteresEspeciales(pagosaex.NoBeneficiario.PaisDeResidParaEfecFisc);
                                }
                                if(pagosaex.Beneficiario != null)
                                {
                                    pagosaex.Beneficiario.ConceptoPago = EliminaCaracteresEspeciales(pagosaex.Beneficiario.ConceptoPago);
                                    pagosaex.Beneficiario.CURP = EliminaCaracteresEspeciales(pagosaex.Beneficiario.CURP);
                                    pagosaex.Beneficiario.DescripcionConcepto = EliminaCaracteresEspeciales(pagosaex.Beneficiario.DescripcionConcepto);
                                    pagosaex.Beneficiario.NomDenRazSocB = EliminaCaracteresEspeciales(pagosaex.Beneficiario.NomDenRazSocB);
                                    pagosaex.Beneficiario.RFC = EliminaCaracteresEspeciales(pagosaex.Beneficiario.RFC);
                                }
                                break;
                            case TipoComplementos.PREMIOS:
                                PremiosEntity premios = item as PremiosEntity;
                                premios.EntidadFederativa = EliminaCaracteresEspeciales(premios.EntidadFederativa);
                                premios.Version = EliminaCaracteresEspeciales(premios.Version);
                                break;
                            case TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL:
                                FideicomisonoempresarialEntity fideico = item as FideicomisonoempresarialEntity;
                                fideico.Version = EliminaCaracteresEspeciales(fideico.Version);
                                if(fideico.IngresosOEntradas != null && fideico.IngresosOEntradas.IntegracIngresos != null)
                                {
                                    fideico.IngresosOEntradas.IntegracIngresos.Concepto = EliminaCaracteresEspeciales(fideico.IngresosOEntradas.IntegracIngresos.Concepto);
                                }
                                if(fideico.DeduccOSalidas != null && fideico.DeduccOSalidas.IntegracEgresos != null)
                                {
                                    fideico.DeduccOSalidas.IntegracEgresos.Concepto = EliminaCaracteresEspeciales(fideico.DeduccOSalidas.IntegracEgresos.Concepto);
                                }
                                break;
                            case TipoComplementos.PLANES_DE_RETIRO:
                                PlanesderetiroEntity plaret = item as PlanesderetiroEntity;
                                plaret.HuboRetirosAnioInmAnt = EliminaCaracteresEspeciales(plaret.HuboRetirosAnioInmAnt);
                                plaret.HuboRetirosAnioInmAntPer = EliminaCaracteresEspeciales(plaret.HuboRetirosAnioInmAntPer);
                                plaret.SistemaFinanc = EliminaCaracteresEspeciales(plaret.SistemaFinanc);
                                plaret.Version = EliminaCaracteresEspeciales(plaret.Version);
                                break;
                            case TipoComplementos.INTERESES_HIPOTECARIOS:
                                IntereseshipotecariosEntity inthipotecario = item as IntereseshipotecariosEntity;
                                inthipotecario.CreditoDeInstFinanc = EliminaCaracteresEspeciales(inthipotecario.CreditoDeInstFinanc);
                                inthipotecario.NumContrato = EliminaCaracteresEspeciales(inthipotecario.NumContrato);
                                inthipotecario.Version = EliminaCaracteresEspeciales(inthipotecario.Version);
                                break;
                            case TipoComplementos.OPERACIONES_CON_DERIVADOS:
                                OperacionesconderivadosEntity operaccon = item as OperacionesconderivadosEntity;
                                operaccon.Version = EliminaCaracteresEspeciales(operaccon.Version);
                                break;
                            case TipoComplementos.SECTOR_FINANCIERO:
                                SectorFinancieroEntity secterfin = item as SectorFinancieroEntity;
                                secterfin.DescripFideicom = EliminaCaracteresEspeciales(secterfin.DescripFideicom);
                                secterfin.IdFideicom = EliminaCaracteresEspeciales(secterfin.IdFideicom);
                                secterfin.NomFideicom = EliminaCaracteresEspeciales(secterfin.NomFideicom);
                                secterfin.Version = EliminaCaracteresEspeciales(secterfin.Version);
                                break;
                        }
                    }
                }
            }
            return Comprobante;
        }

        /// <summary>
        /// Normalises one text field. Pipes, which delimit the chain, are removed outright. Tab,
        /// vertical tab, line feed, carriage return, form feed and NUL each become a space. The
        /// result is then trimmed and runs of spaces are collapsed. Null or empty input is returned
        /// unchanged.
        /// </summary>
        private string EliminaCaracteresEspeciales(string Field)
        {
            if (!string.IsNullOrEmpty(Field))
            {
                // Removing the pipe instead of replacing it joins the text on either side, so
                // 'A|B' becomes 'AB'.
                Field = Field.Replace("|", "");
                Field = Field.Replace("\t", " ");
                Field = Field.Replace("\x0B", " ");
                Field = Field.Replace("\n", " ");
                Field = Field.Replace("\r", " ");
                Field = Field.Replace("\f", " ");
                Field = Field.Replace("\0", " ");
                // Trim runs before the collapsing loop, so leading and trailing spaces created by
                // the replacements above are removed entirely, not just reduced to one.
                Field = Field.Trim();
                // Repeats until no double space is left, since one Replace can leave new pairs
                // behind. Example: 'a\t\n b' becomes 'a   b' with three spaces, then 'a  b', then
                // 'a b'.
                while (Field.Contains("  "))
                {
                    Field = Field.Replace("  ", " ");
                }
            }
            return Field;
        }
    }
}
